' Stand-in for the third-party JH.CommBase serial library: the base class CommBase that the Lenz
' (Lenz_RS232) and HSI-88 (HSI_RS232, CommHSI88) drivers subclass. Only the members they call;
' the work is handed on to System.IO.Ports.SerialPort, read by a background thread. Under Mono a
' pty (e.g. one end of a socat pair, by path or symlink) is opened directly, as Mono's SerialPort
' cannot open one.
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Threading

Public MustInherit Class CommBase

    Public Enum Handshake
        None = IO.Ports.Handshake.None
        CtsRts = IO.Ports.Handshake.RequestToSend
        CTS_RTS = CtsRts
    End Enum

    Public Enum Parity
        None = IO.Ports.Parity.None
    End Enum

    Public Enum StopBits
        One = IO.Ports.StopBits.One
    End Enum

    ''' <summary>
    ''' Port settings read by Open through CommSettings.
    ''' </summary>
    Public Class CommBaseSettings
        Public Port As String = "COM1"
        Public BaudRate As Integer = 2400
        Public Handshake As CommBase.Handshake = CommBase.Handshake.None
        Public Parity As CommBase.Parity = CommBase.Parity.None
        Public DataBits As Integer = 8
        Public StopBits As CommBase.StopBits = CommBase.StopBits.One
        ''' <summary>Reopen the port on Send when it has been lost.</summary>
        Public AutoReopen As Boolean
        ''' <summary>Write timeout in milliseconds per byte sent; 0 waits without limit.</summary>
        Public SendTimeoutMultiplier As UInteger

        Public Sub SetStandard(ByVal Port As String, ByVal Baud As Integer, ByVal Hs As CommBase.Handshake)
            Me.Port = Port
            BaudRate = Baud
            Handshake = Hs
        End Sub
    End Class

    ' The open line: a SerialPort or a Pty; the reader thread stops once it is another.
    Private Line As Object
    Private Reader As Thread

    Protected MustOverride Function CommSettings() As CommBaseSettings

    ''' <summary>Each received byte, on the reader thread.</summary>
    Protected Overridable Sub OnRxChar(ByVal ch As Byte)
    End Sub

    ''' <summary>An error on the reader thread.</summary>
    Protected Overridable Sub OnRxException(ByVal e As Exception)
    End Sub

    Public ReadOnly Property Online As Boolean
        Get
            Dim l As Object = Line
            Return l IsNot Nothing AndAlso (TypeOf l Is Pty OrElse DirectCast(l, SerialPort).IsOpen)
        End Get
    End Property

    ''' <summary>
    ''' Opens the port with CommSettings(); errors are thrown.
    ''' </summary>
    Public Function Open() As Boolean
        If Online Then Return True
        Dim s As CommBaseSettings = CommSettings()
        Dim p As New SerialPort(s.Port, s.BaudRate, CType(s.Parity, IO.Ports.Parity), s.DataBits, CType(s.StopBits, IO.Ports.StopBits))
        p.Handshake = CType(s.Handshake, IO.Ports.Handshake)
        p.ReadTimeout = 200
        Dim l As Object = p
        Try
            p.Open()
        Catch ex As Exception When Environment.OSVersion.Platform = PlatformID.Unix
            ' Mono's SerialPort sets DTR on open, which a pty refuses, and takes only the usual
            ' baud rates.
            l = Pty.Open(s.Port)
        End Try
        Line = l
        Reader = New Thread(AddressOf ReadLoop) With {.IsBackground = True, .Name = "CommBase " & s.Port}
        Reader.Start(l)
        Return True
    End Function

    Public Sub Close()
        Dim l As Object = Line
        Line = Nothing
        If l Is Nothing Then Return
        CloseLine(l)
        If Reader IsNot Nothing AndAlso Reader IsNot Thread.CurrentThread Then Reader.Join(1000)
        Reader = Nothing
    End Sub

    Public Sub Send(ByVal toSend() As Byte, ByVal len As Integer)
        If Not Online AndAlso CommSettings().AutoReopen Then Open()
        Dim l As Object = Line
        If l Is Nothing Then Throw New InvalidOperationException("Port not open")
        If TypeOf l Is Pty Then
            DirectCast(l, Pty).Write(toSend, len)
            Return
        End If
        Dim p As SerialPort = DirectCast(l, SerialPort)
        Dim m As UInteger = CommSettings().SendTimeoutMultiplier
        If m > 0 Then p.WriteTimeout = CInt(Math.Min(Integer.MaxValue, CLng(m) * len))
        p.Write(toSend, 0, len)
    End Sub

    Private Shared Sub CloseLine(ByVal l As Object)
        If TypeOf l Is Pty Then DirectCast(l, Pty).Close() Else DirectCast(l, SerialPort).Close()
    End Sub

    ''' <summary>
    ''' Reads until Close. A read error closes the port (AutoReopen opens it again on Send); an
    ''' exception thrown by OnRxChar is handed to OnRxException and reading goes on.
    ''' </summary>
    Private Sub ReadLoop(ByVal l As Object)
        Dim buf(255) As Byte
        Do While Line Is l
            Dim n As Integer
            Try
                If TypeOf l Is Pty Then
                    n = DirectCast(l, Pty).Read(buf)
                Else
                    n = DirectCast(l, SerialPort).Read(buf, 0, buf.Length)
                End If
            Catch ex As TimeoutException
                Continue Do
            Catch ex As Exception
                If Line IsNot l Then Exit Do
                Line = Nothing
                Try
                    CloseLine(l)
                Catch
                End Try
                OnRxException(ex)
                Exit Do
            End Try
            For i As Integer = 0 To n - 1
                Try
                    OnRxChar(buf(i))
                Catch ex As Exception
                    OnRxException(ex)
                End Try
            Next
        Loop
    End Sub

    ''' <summary>
    ''' A pty opened through libc and set raw; a read waits at most 200 ms.
    ''' </summary>
    Private Class Pty
        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public REvents As Short
        End Structure
        <DllImport("libc", SetLastError:=True)> Private Shared Function open(ByVal path As String, ByVal flags As Integer) As Integer
        End Function
        <DllImport("libc", SetLastError:=True)> Private Shared Function read(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        End Function
        <DllImport("libc", SetLastError:=True)> Private Shared Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        End Function
        <DllImport("libc")> Private Shared Function poll(ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
        End Function
        <DllImport("libc")> Private Shared Function close(ByVal fd As Integer) As Integer
        End Function
        <DllImport("libc")> Private Shared Function tcgetattr(ByVal fd As Integer, ByVal termios() As Byte) As Integer
        End Function
        <DllImport("libc")> Private Shared Sub cfmakeraw(ByVal termios() As Byte)
        End Sub
        <DllImport("libc")> Private Shared Function tcsetattr(ByVal fd As Integer, ByVal action As Integer, ByVal termios() As Byte) As Integer
        End Function

        Private Fd As Integer

        Public Shared Function Open(ByVal path As String) As Pty
            Dim fd As Integer = open(path, &H102) ' O_RDWR | O_NOCTTY
            If fd < 0 Then Throw New IO.IOException(path & ": " & New ComponentModel.Win32Exception(Marshal.GetLastWin32Error).Message)
            Dim t(255) As Byte ' struct termios, not looked into
            If tcgetattr(fd, t) = 0 Then
                cfmakeraw(t)
                tcsetattr(fd, 0, t)
            End If
            Return New Pty With {.Fd = fd}
        End Function

        Public Function Read(ByVal buf() As Byte) As Integer
            Dim p As New PollFd With {.Fd = Fd, .Events = 1} ' POLLIN
            If poll(p, 1, 200) <= 0 Then Throw New TimeoutException
            Dim n As Integer = CInt(read(Fd, buf, New IntPtr(buf.Length)))
            If n <= 0 Then Throw New IO.IOException(If(n = 0, "Line closed", "Read error " & Marshal.GetLastWin32Error))
            Return n
        End Function

        Public Sub Write(ByVal buf() As Byte, ByVal len As Integer)
            Dim b() As Byte = buf.Take(len).ToArray
            Do While b.Length > 0
                Dim n As Integer = CInt(write(Fd, b, New IntPtr(b.Length)))
                If n < 0 Then Throw New IO.IOException("Write error " & Marshal.GetLastWin32Error)
                b = b.Skip(n).ToArray
            Loop
        End Sub

        Public Sub Close()
            close(Fd)
        End Sub
    End Class

End Class
