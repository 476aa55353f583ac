' Stand-in for the thermal sensor device.
' Opens a pseudo-terminal, links its slave to a path (default /dev/ttyS99)
' and answers frame requests on the master with a synthetic heat scene.
' Request: A5 5A 01 sideHigh sideLow 0D (side 8 or 16).
' Answer: two length bytes (N, high byte first), then N bytes:
'   A5 5A, side*side pixels (signed 16-bit big-endian, Celsius x 10), 0D 0A side.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Module Program
    <DllImport("libc", SetLastError:=True)>
    Private Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function tcgetattr(fd As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function tcsetattr(fd As Integer, action As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")>
    Private Sub cfmakeraw(termios As Byte())
    End Sub
    <DllImport("libc", SetLastError:=True)>
    Private Function symlink(target As String, linkpath As String) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function unlink(path As String) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function read(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function write(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100
    Private Const TCSANOW As Integer = 0

    Private ReadOnly Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
    Private ReadOnly Rng As New Random()

    Function Main(args As String()) As Integer
        Dim linkPath As String = If(args.Length > 0, args(0), "/dev/ttyS99")

        Dim master As Integer = posix_openpt(O_RDWR Or O_NOCTTY)
        If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then
            Return Fail("cannot open a pseudo-terminal")
        End If
        Dim slaveName As String = Marshal.PtrToStringAnsi(ptsname(master))

        ' Keep the slave open so the pty does not hang up between clients.
        Dim slave As Integer = open(slaveName, O_RDWR Or O_NOCTTY)
        If slave < 0 Then Return Fail("cannot open " & slaveName)
        Dim tio(255) As Byte
        If tcgetattr(slave, tio) <> 0 Then Return Fail("tcgetattr failed")
        cfmakeraw(tio)
        If tcsetattr(slave, TCSANOW, tio) <> 0 Then Return Fail("tcsetattr failed")

        unlink(linkPath)
        If symlink(slaveName, linkPath) <> 0 Then Return Fail("cannot link " & linkPath)

        Console.WriteLine("sensor stand-in on " & linkPath & " (pty " & slaveName & ")")
        Console.Out.Flush()

        Dim pending As New List(Of Byte)
        Dim buf(4095) As Byte
        Do
            Dim n As Integer = read(master, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then
                Threading.Thread.Sleep(50)
                Continue Do
            End If
            For i As Integer = 0 To n - 1
                pending.Add(buf(i))
            Next
            HandleRequests(master, pending)
        Loop
    End Function

    Private Function Fail(message As String) As Integer
        Console.Error.WriteLine("sensor stand-in: " & message & " (errno " & Marshal.GetLastWin32Error() & ")")
        Return 1
    End Function

    ' Take whole requests off the front of pending; drop bytes until A5 5A.
    Private Sub HandleRequests(fd As Integer, pending As List(Of Byte))
        Do While pending.Count > 0
            If pending(0) <> &HA5 OrElse (pending.Count > 1 AndAlso pending(1) <> &H5A) Then
                pending.RemoveAt(0)
            ElseIf pending.Count < 6 Then
                Exit Do
            ElseIf pending(2) <> 1 OrElse pending(5) <> &HD Then
                pending.RemoveAt(0)
            Else
                Dim side As Integer = pending(3) * 256 + pending(4)
                pending.RemoveRange(0, 6)
                If side = 8 OrElse side = 16 Then SendFrame(fd, side)
            End If
        Loop
    End Sub

    Private Sub SendFrame(fd As Integer, side As Integer)
        Dim n As Integer = 2 * side * side + 5
        Dim frame(n + 1) As Byte
        frame(0) = CByte(n >> 8)
        frame(1) = CByte(n And &HFF)
        frame(2) = &HA5
        frame(3) = &H5A
        Dim t As Double = Clock.Elapsed.TotalSeconds
        Dim p As Integer = 4
        For row As Integer = 0 To side - 1
            For col As Integer = 0 To side - 1
                Dim x As Double = (col + 0.5) / side
                Dim y As Double = (row + 0.5) / side
                Dim v As Integer = CInt(Math.Round(Scene(x, y, t) * 10))
                frame(p) = CByte((v >> 8) And &HFF)
                frame(p + 1) = CByte(v And &HFF)
                p += 2
            Next
        Next
        frame(p) = &HD
        frame(p + 1) = &HA
        frame(p + 2) = CByte(side)

        Dim done As Integer = 0
        Do While done < frame.Length
            Dim rest(frame.Length - done - 1) As Byte
            Array.Copy(frame, done, rest, 0, rest.Length)
            Dim w As Integer = write(fd, rest, New IntPtr(rest.Length)).ToInt32()
            If w <= 0 Then Exit Do
            done += w
        Loop
    End Sub

    ' Temperature in Celsius at (x, y) in the unit square at time t seconds:
    ' a mild gradient around 23 C, a warm blob circling with a 40 s period, tiny noise.
    Private Function Scene(x As Double, y As Double, t As Double) As Double
        Dim background As Double = 22.5 + 1.5 * x + 0.5 * y
        Dim angle As Double = 2 * Math.PI * t / 40
        Dim cx As Double = 0.5 + 0.3 * Math.Cos(angle)
        Dim cy As Double = 0.5 + 0.3 * Math.Sin(angle)
        Dim d2 As Double = (x - cx) * (x - cx) + (y - cy) * (y - cy)
        Dim blob As Double = 12.5 * Math.Exp(-d2 / (2 * 0.12 * 0.12))
        Return background + blob + (Rng.NextDouble() - 0.5) * 0.2
    End Function
End Module
