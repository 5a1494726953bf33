' Stand-in for the device that ObvaZo updates, so that the program can be run and tested on a
' machine without one. It opens a pseudo-terminal, links the port name it is given (e.g. COM3)
' in its working directory to the slave end, and answers on the line as shared/jobs.md says.
' Arguments: port name, firmware version (e.g. v5.2), flash size in bytes (2048), image file, and
' "nochecksum" to leave an update's checksum unanswered, as a device that stops answering does.
Module Device
    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &O400

    Private Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Private Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkpath As String) As Integer
    Private Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    Private Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr

    Private master As Integer

    Sub Main(ByVal args() As String)
        Dim port As String = args(0)
        Dim version As String = args(1)
        Dim flash As Integer = If(args.Length > 2, CInt(args(2)), 2048)
        Dim imageFile As String = If(args.Length > 3, args(3), "image.bin")
        Dim answersChecksum As Boolean = args.Length < 5 OrElse args(4) <> "nochecksum"
        master = posix_openpt(O_RDWR Or O_NOCTTY)
        grantpt(master)
        unlockpt(master)
        Dim slave As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(master))
        ' Kept open, so that the line stays up while the program closes and reopens its end.
        open(slave, O_RDWR Or O_NOCTTY)
        IO.File.Delete(port)
        symlink(slave, port)
        Console.WriteLine(port & " -> " & slave & ", firmware " & version & ", flash " & flash)

        Dim b(0) As Byte
        Dim command As String = ""
        Dim image As IO.MemoryStream = Nothing
        Do While read(master, b, New IntPtr(1)).ToInt32() = 1
            If image Is Nothing Then
                command &= Chr(b(0))
                If command.EndsWith(";FW:?") Then
                    Console.WriteLine("received "";FW:?"", answering FW:" & version)
                    Send(System.Text.Encoding.ASCII.GetBytes("FW:" & version & vbCrLf))
                    command = ""
                ElseIf b(0) = Asc("9") AndAlso Val(version.TrimStart("v"c)) >= 5.0 Then
                    Console.WriteLine("received ""9"", update mode")
                    image = New IO.MemoryStream()
                    Send({13})
                ElseIf b(0) = Asc("9") Then
                    Console.WriteLine("received ""9"", ignored below v5.0")
                End If
            ElseIf image.Length < flash Then
                image.WriteByte(b(0))
                If image.Length Mod 64 = 0 Then Send({If(image.Length < flash, 13, 10)})
            ElseIf b(0) = 10 Then
                Dim sum As Integer = 0
                For Each x As Byte In image.ToArray()
                    sum = (sum + x) And 255
                Next
                IO.File.WriteAllBytes(imageFile, image.ToArray())
                Console.WriteLine("received " & image.Length & " bytes into " & imageFile & ", checksum " & sum)
                If answersChecksum Then Send({CByte(sum)})
                image = Nothing
            End If
        Loop
    End Sub

    Private Sub Send(ByVal bytes() As Byte)
        write(master, bytes, New IntPtr(bytes.Length))
    End Sub
End Module
