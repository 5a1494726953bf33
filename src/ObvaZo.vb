''' <summary>
''' Loads a .bin flash image, finds the device by asking each serial port for its firmware version,
''' then uploads the image from offset 512 in 64-byte blocks whenever the device asks for one. The
''' open button reads the file and calls Csatlakozás, which leaves sptSorosPort open on the port
''' that answered; the continue button then uses that same port for the upload. Every wait shares
''' intIdo as a countdown that Timer1_Tick lowers, and the waiting loops call Application.DoEvents
''' so that tick can run.
''' </summary>
Public Class ObvaZo
    ''' <summary>
    ''' Countdown in Timer1 ticks, set by Rec_String, Varakozas and StringAdóVevő and lowered by
    ''' Timer1_Tick; a wait ends when it reaches zero.
    ''' </summary>
    Dim intIdo As Integer
    Dim buffer(100) As Byte
    ''' <summary>
    ''' Filled by the open button and read by the upload from index 512 onward.
    ''' </summary>
    Dim Tárgykód() As Byte     'bin file byte-ok
    Private Sub ButMegnyitás_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButMegnyitás.Click
        Dim filenév As String = ""
        Dim elsoper As Integer
        OpenFileDialog1.Reset()
        OpenFileDialog1.Filter = "Flash Fájl (*.bin)|*.bin"
        OpenFileDialog1.Title = "Flash fájl kiválasztása"
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        Else
            filenév = OpenFileDialog1.FileName 'teljes név és elérési út
        End If
        Tárgykód = My.Computer.FileSystem.ReadAllBytes(filenév)
        ' Leaves elsoper at the position of the last backslash. For "C:\fw\abc.bin" it is 6, so
        ' Right takes 13 - 6 = 7 characters, "abc.bin", and the next line trims that to "abc".
        For i As Integer = 1 To Len(filenév) 'az utolsó \ jel keresése
            If Mid(filenév, i, 1) = "\" Then elsoper = i
        Next
        LabNév1.Text = Microsoft.VisualBasic.Right(filenév, Len(filenév) - elsoper)
        LabNév1.Text = LabNév1.Text.Substring(0, LabNév1.Text.Length - 4)    '3 karakter levágása a pont is kell!!!

        If Len(filenév) <> 0 Then 'Olvasás megtörtént
            LabNév.Visible = True
            LabNév1.Visible = True
            LabRéginév.Visible = True
            LabRégi.Visible = True
            LabRéginév.Text = "?"
        End If
        LabNév1.BackColor = Color.PaleGreen
        ' Sending starts at offset 512, so a file of 512 bytes or fewer has nothing to send.
        butTovább.Enabled = Tárgykód.Length > 512
        PrgFrissítés.Value = 0
        PrgFrissítés.Maximum = Math.Max(Tárgykód.Length - 512, 0)
        LabRéginév.Text = "?"
        ' The window's close box stays hidden while ports are probed and is restored only if no
        ' device answers.
        Me.ControlBox = False

        If Csatlakozás() = False Then
            MsgBox("Nincs a készülék csatlakoztatva", MsgBoxStyle.Critical, "Frissítés")
            PrgFrissítés.Visible = False
            butTovább.Visible = False
            ButMegnyitás.Enabled = True
            Me.ControlBox = True
        Else

            butTovább.Visible = True
            butKilépés.Visible = True
        End If

    End Sub

    Private Function Csatlakozás() As Boolean
        Dim fw As String
        Dim helyzet As Integer
        Dim Kitelepites As String
        Csatlakozás = False
        ' These timeouts also bound the later ReadByte that waits for the checksum in the upload.
        sptSorosPort.ReadTimeout = 1000
        sptSorosPort.WriteTimeout = 1000
        For i = 1 To 256 'Firmware verziószám 
            Try
                sptSorosPort.Close()
                ' Ports that don't exist or can't be opened throw, and the empty Catch moves on to
                ' the next number.
                sptSorosPort.PortName = "COM" & i
                sptSorosPort.Open()
                If sptSorosPort.BytesToRead > 0 Then fw = sptSorosPort.ReadExisting()    'üresítés
                ' Integer 0 is sent as the text "0". The call waits up to three ticks for a
                ' CR-ended reply, which is discarded.
                StringAdóVevő(0)
                sptSorosPort.Write(";FW:?")        'üzenet a készülék felé
                ' Returns whatever arrived before two silent ticks. A port that answers without
                ' "FW:" stays open until Close at the start of the next pass.
                fw = Rec_String(2, False)
                If Len(fw) = 0 Then   'Ha nincs hang az adóvevőn
                    sptSorosPort.Close()
                ElseIf fw.Contains("FW:") Then 'ha van firmware válaszként
                    helyzet = fw.IndexOf(":")
                    Kitelepites = fw.Substring(helyzet + 1)
                    ' Drops the last two characters, so "FW:v5.0" followed by CR LF leaves "v5.0".
                    Kitelepites = Kitelepites.Substring(0, Kitelepites.Length - 2)
                    LabRéginév.Text = Kitelepites
                    Csatlakozás = True
                    Exit For   'kilépés a ciklusból
                End If
            Catch ex As Exception
            End Try
        Next
    End Function

    ''' <summary>
    ''' Waits until Idő ticks pass with no new data, and each received chunk restarts the countdown.
    ''' With Egy_Byte set, it returns the first non-empty chunk at once, which may hold more than
    ''' one character; on timeout it returns what was collected, or "" if nothing came.
    ''' </summary>
    Public Function Rec_String(ByVal Idő As Integer, ByVal Egy_Byte As Boolean) As String
        Dim ideiglenes As String
        Dim vevo As String = ""
        intIdo = Idő
        Timer1.Enabled = True
        Do
            If intIdo = 0 Then
                Timer1.Enabled = False
                Rec_String = vevo
                Exit Do  ' Időtúlfutás
            End If

            Application.DoEvents()
            ideiglenes = If(sptSorosPort.BytesToRead > 0, sptSorosPort.ReadExisting(), "")
            If Egy_Byte Then 'csak egy byte-ig vár
                If ideiglenes <> "" Then
                    Timer1.Enabled = False
                    Rec_String = ideiglenes
                    Exit Do ' Egy byte érkezett
                End If
            End If
            vevo = vevo + ideiglenes
            If ideiglenes <> "" Then intIdo = Idő ' Ha jön valami, akkor nem lesz időtúlfutás
        Loop
    End Function
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stops at zero, so a wait that has already ended stays ended.
        If intIdo > 0 Then
            intIdo = intIdo - 1
        End If
    End Sub
    ''' <summary>
    ''' Pads a one-character string with a leading zero ("7" becomes "07"); any other length is
    ''' returned unchanged.
    ''' </summary>
    Public Function Két_karakter(ByVal szám As String) As String
        Két_karakter = szám
        If Két_karakter.Length = 1 Then Két_karakter = "0" & Két_karakter
    End Function
    Private Sub Art_2010_Flash_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub TxtAzonosító_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Blocks for ido ticks while still handling window messages.
    ''' </summary>
    Private Sub Varakozas(ByVal ido As Integer)
        intIdo = ido
        Timer1.Enabled = True
        Do
            Application.DoEvents()
            If intIdo = 0 Then
                Timer1.Enabled = False
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Sends instring, then collects data until a CR arrives or three ticks pass. The reply
    ''' includes the CR; a timeout gives "" even if some data had come in.
    ''' </summary>
    Public Function StringAdóVevő(ByVal instring As String) As String
        Dim vevo As String = ""
        sptSorosPort.Write(instring)
        intIdo = 3
        Timer1.Enabled = True
        Timer1.Start()
        Do
            Application.DoEvents()
            If intIdo = 0 Then
                StringAdóVevő = ""  ' Időtúlfutás
                Exit Do
            End If
            If sptSorosPort.BytesToRead > 0 Then vevo = vevo + sptSorosPort.ReadExisting()
            If InStr(vevo, Chr(13)) <> 0 Then ' Ha vége
                StringAdóVevő = vevo
                Exit Do
            End If
        Loop
    End Function

    Private Sub butKilépés_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butKilépés.Click
        ' End stops the whole application right after the form is disposed.
        Me.Dispose()
        End
    End Sub

    Private Sub butTovább_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butTovább.Click
        Dim indítás As String
        Dim Vevőkód As Integer
        Dim ellenorző As Integer = 0
        Dim polling_helye As Long
        Dim j As Integer


        ButMegnyitás.Enabled = False
        Me.PrgFrissítés.Visible = True
        Me.ControlBox = False
        Me.butTovább.Enabled = False
        Me.butKilépés.Enabled = False

        ' "9" puts the device into update mode. From then on, each CR it sends asks for the next
        ' 64 bytes and LF means it has all it needs.
        sptSorosPort.Write("9")             'frissítési üzemmód elindítása
        polling_helye = 512
        Do
            ' A silence of 10 ticks counts as no answer. Before any block has been sent, this is
            ' reported as firmware too old to update, and after that as a failed update.
            indítás = Rec_String(10, True)
            If indítás = "" Then
                If polling_helye = 512 Then
                    MessageBox.Show("A(z) '" & LabRéginév.Text & "' verziójú firmware-t nem lehet frissíteni." & Chr(13) & Chr(10) & "Frissíteni csak a 'v5.0', vagy a magasabb verziószámú firmware-t lehet.", "Üzenet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show("A frissítés közben hiba történt." & Chr(13) & Chr(10) & "Valószínűleg a készülék nem fog működni!", "Frissítés", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Exit Do
            Else
                PrgFrissítés.Value = polling_helye - 512
                If indítás = Chr(13) Then      'ha várakozik  - CR
                    For j = 1 To 64
                        sptSorosPort.Write(Tárgykód, polling_helye, 1)   'karakter küldése 1 byte,
                        ellenorző = ellenorző + Tárgykód(polling_helye)  'ellenőrző
                        ' Keeps the running sum to one byte, for example bytes 0xFF and 0x02 give
                        ' 257 And 255 = 1.
                        ellenorző = ellenorző And 255                    '1 byte széles
                        polling_helye = polling_helye + 1    'címek léptetése
                    Next
                ElseIf indítás = Chr(10) Then              'frissítés vége, ellenőrző küldése - LF
                    ' After the LF, the device sends back one byte: its own checksum of what it
                    ' received.
                    sptSorosPort.Write(Chr(10))            'ENTER leütés frissítési idő vége
                    Try
                        Vevőkód = sptSorosPort.ReadByte()      'Ha sikeres a frissítés
                    Catch ex As TimeoutException
                        Vevőkód = -1                           ' No checksum within ReadTimeout: failed
                    End Try
                    ' Only an exact match with the locally summed byte counts as success. Any
                    ' other reply, CR or LF, is ignored, and the loop keeps waiting.
                    If Vevőkód = ellenorző Then            ' Ha jó, akkor
                        LabNév1.BackColor = Color.Orange
                        MsgBox("A készülék frissítése sikerült", MsgBoxStyle.Information, "Frissítés")
                    Else
                        MsgBox("A frissítés közben hiba történt." & Chr(13) & "Valószínűleg a készülék nem fog működni!", MsgBoxStyle.Critical, "Frissítés")
                    End If
                    Exit Do
                End If
            End If
        Loop
        ' Whatever the result, the controls locked at the start are released again.
        PrgFrissítés.Visible = False
        ButMegnyitás.Enabled = True
        butKilépés.Enabled = True
        Me.ControlBox = True

    End Sub

End Class
