<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The jobs that use the serial line, through the form's own code, with the device stand-in on COM3.
Public Class KészülékTests
    Implements IDisposable

    ' The tests' working directory, where the stand-in links COM3 and writes the image it received.
    Private ReadOnly mappa As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vonal")
    Private ReadOnly eredeti As String = Environment.CurrentDirectory
    Private ReadOnly firmware As String = IO.Path.Combine(mappa, "app5.bin")
    Private ReadOnly ablak As New Global.ObvaZo.ObvaZo()
    Private készülék As Process

    Public Sub New()
        If IO.Directory.Exists(mappa) Then IO.Directory.Delete(mappa, True)
        IO.Directory.CreateDirectory(mappa)
        Environment.CurrentDirectory = mappa
        IO.File.WriteAllBytes(firmware, Enumerable.Range(0, 2560).Select(Function(i) CByte(i Mod 251)).ToArray())
        ablak.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ablak.Dispose()
        If készülék IsNot Nothing Then készülék.Kill()
        Environment.CurrentDirectory = eredeti
    End Sub

    Private Sub Készülék_indul(ByVal verzió As String, Optional ByVal ellenőrző As String = "")
        készülék = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Device.exe") & """ COM3 " & verzió & " 2048 image.bin " & ellenőrző) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = mappa})
        Dim határidő As Date = Date.Now.AddSeconds(10)
        Do Until IO.File.Exists("COM3") OrElse Date.Now > határidő
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Sub Készülék_kihúz()
        készülék.Kill()
        készülék.WaitForExit()
        készülék = Nothing
        IO.File.Delete("COM3")
    End Sub

    ' Clicks a button of the form; a file dialog that opens gets the file name (or Cancel when it is
    ' Nothing), and a message box that opens is closed. Returns the message box's text, if one opened.
    Private Function Kattint(ByVal gomb As String, Optional ByVal fájl As String = Nothing) As String
        Dim üzenet As String = Nothing
        Dim lépés As Integer = 0
        Dim időzítő As New Timer With {.Interval = 200}
        AddHandler időzítő.Tick,
            Sub()
                Dim nyitott As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot ablak AndAlso f.Visible).ToList()
                Dim párbeszéd As Form = nyitott.FirstOrDefault(Function(f) f.Text = "Flash fájl kiválasztása")
                Dim dobozok As List(Of Form) = nyitott.Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                For Each doboz As Form In dobozok
                    ' A box over the file dialog is the dialog's own, e.g. about a folder that is gone.
                    If párbeszéd Is Nothing Then üzenet = CStr(doboz.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(doboz))
                    doboz.Close()
                Next
                If dobozok.Count = 0 AndAlso párbeszéd IsNot Nothing Then
                    ' The dialog first goes to the file's folder: in a folder that is gone, it opens nothing.
                    If fájl IsNot Nothing Then párbeszéd.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = If(lépés = 0, mappa, fájl)
                    lépés += 1
                    ' Clicked after this tick, so that a box the dialog opens does not stop the timer.
                    párbeszéd.BeginInvoke(New MethodInvoker(AddressOf párbeszéd.Controls.OfType(Of Button)().First(Function(b) b.Text = If(fájl Is Nothing, "Cancel", "Open")).PerformClick))
                End If
            End Sub
        időzítő.Start()
        Try
            CType(ablak.Controls(gomb), Button).PerformClick()
        Finally
            időzítő.Dispose()
        End Try
        Return üzenet
    End Function

    Private Function Címke(ByVal név As String) As Label
        Return CType(ablak.Controls(név), Label)
    End Function

    <Fact>
    Public Sub Firmware_választás_és_a_készülék_verziója()
        Készülék_indul("v5.2")
        Assert.Null(Kattint("ButMegnyitás"))
        Assert.False(Címke("LabNév1").Visible)

        Assert.Null(Kattint("ButMegnyitás", firmware))
        ' The name is cut at the last "\"; a path from Mono's dialog has none, so all of it stays.
        Assert.Equal(IO.Path.Combine(mappa, "app5"), Címke("LabNév1").Text)
        Assert.Equal("v5.2", Címke("LabRéginév").Text)
        Assert.True(ablak.Controls("butTovább").Visible)
    End Sub

    <Fact>
    Public Sub StringAdóVevő_CR_ig_vár_különben_üres()
        Készülék_indul("v5.2")
        Kattint("ButMegnyitás", firmware)
        Assert.Equal("", ablak.StringAdóVevő("0"))
        Assert.StartsWith("FW:v5.2" & vbCr, ablak.StringAdóVevő(";FW:?"))
    End Sub

    <Fact>
    Public Sub Készülék_nélkül_hibaüzenet()
        Assert.Equal("Nincs a készülék csatlakoztatva", Kattint("ButMegnyitás", firmware))
        Assert.False(ablak.Controls("butTovább").Visible)

        ' Found once, then unplugged: Frissítés on the closed port must go.
        Készülék_indul("v5.2")
        Kattint("ButMegnyitás", firmware)
        Készülék_kihúz()
        Assert.Equal("Nincs a készülék csatlakoztatva", Kattint("ButMegnyitás", firmware))
        Assert.False(ablak.Controls("butTovább").Visible)
    End Sub

    <Fact>
    Public Sub Frissítés_a_fájlt_512_től_küldi()
        Készülék_indul("v5.2")
        Kattint("ButMegnyitás", firmware)
        Assert.Equal("A készülék frissítése sikerült", Kattint("butTovább"))
        Assert.Equal(IO.File.ReadAllBytes(firmware).Skip(512).ToArray(), IO.File.ReadAllBytes("image.bin"))
        Assert.Equal(Color.Orange, Címke("LabNév1").BackColor)

        ' No checksum within the read timeout is a failed update.
        Készülék_kihúz()
        Készülék_indul("v5.2", "nochecksum")
        Kattint("ButMegnyitás", firmware)
        Assert.StartsWith("A frissítés közben hiba történt.", Kattint("butTovább"))
        Assert.Equal(Color.PaleGreen, Címke("LabNév1").BackColor)
    End Sub

    <Fact>
    Public Sub Régi_firmware_nem_frissíthető()
        Készülék_indul("v4.9")
        Kattint("ButMegnyitás", firmware)
        Assert.Contains("'v4.9' verziójú firmware-t nem lehet frissíteni", Kattint("butTovább"))
        Assert.False(IO.File.Exists("image.bin"))
    End Sub
End Class
