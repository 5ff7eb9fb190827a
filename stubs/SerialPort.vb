' Replacement for System.IO.Ports.SerialPort, compiled into RfTool.exe only off Windows: Mono's own
' class throws on ReceivedBytesThreshold and cannot open a pseudo-terminal. It keeps just the members
' that RfToolForm calls and works on the tty file that PortName names, through the C library.
Imports System.Runtime.InteropServices

Namespace Global.System.IO.Ports

    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class SerialPort
        Inherits ComponentModel.Component

        Private Const O_RDWR As Integer = 2
        Private Const O_NOCTTY As Integer = &H100
        Private Const POLLIN As Short = 1

        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Dim Fd As Integer
            Dim Events As Short
            Dim REvents As Short
        End Structure

        Private Declare Function NativeOpen Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
        Private Declare Function NativeClose Lib "libc" Alias "close" (ByVal fd As Integer) As Integer
        Private Declare Function NativeRead Lib "libc" Alias "read" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function NativeWrite Lib "libc" Alias "write" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function NativePoll Lib "libc" Alias "poll" (ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
        Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios() As Byte) As Integer
        Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal actions As Integer, ByVal termios() As Byte) As Integer
        Private Declare Function tcflush Lib "libc" (ByVal fd As Integer, ByVal queue As Integer) As Integer
        Private Declare Sub cfmakeraw Lib "libc" (ByVal termios() As Byte)
        Private Declare Function cfsetspeed Lib "libc" (ByVal termios() As Byte, ByVal speed As UInteger) As Integer

        Public Event DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)

        Public PortName As String = "COM1"
        ''' <summary>
        ''' BaudRate is a plain field read only in Open. Setting it on an open port leaves the tty
        ''' speed unchanged, unlike System.IO.Ports, which applies it at once.
        ''' </summary>
        Public BaudRate As Integer = 9600
        Public ReceivedBytesThreshold As Integer = 1
        ''' <summary>
        ''' Never read in this stub. The .NET class uses it as the driver's write buffer size.
        ''' </summary>
        Public WriteBufferSize As Integer = 2048

        Private m_Fd As Integer = -1
        Private m_Reader As Threading.Thread
        Private m_Stop As Boolean
        Private ReadOnly m_Received As New List(Of Byte)

        Public Sub New(ByVal container As ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen() As Boolean
            Get
                Return m_Fd >= 0
            End Get
        End Property

        ''' <summary>
        ''' Opens the tty raw at BaudRate and starts the reader that raises DataReceived.
        ''' </summary>
        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim fd As Integer = NativeOpen(PortName, O_RDWR Or O_NOCTTY)
            If fd < 0 Then Throw New IOException("Cannot open " & PortName)
            Dim termios(63) As Byte
            If tcgetattr(fd, termios) = 0 Then
                cfmakeraw(termios)
                cfsetspeed(termios, CUInt(BaudRate))
                tcsetattr(fd, 0, termios)
            End If
            m_Fd = fd
            DiscardInBuffer()
            m_Stop = False
            m_Reader = New Threading.Thread(AddressOf ReadLoop)
            m_Reader.IsBackground = True
            m_Reader.Start()
        End Sub

        ''' <summary>
        ''' The reader has stopped before the tty is closed, so it cannot take the bytes of a later Open.
        ''' </summary>
        Public Sub Close()
            If Not IsOpen Then Return
            m_Stop = True
            If m_Reader IsNot Threading.Thread.CurrentThread Then m_Reader.Join()
            NativeClose(m_Fd)
            m_Fd = -1
        End Sub

        ''' <summary>
        ''' The form's components dispose of the port with the form, which closes it.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub ReadLoop()
            Dim chunk(255) As Byte
            Dim fds As PollFd
            fds.Fd = m_Fd
            fds.Events = POLLIN
            While Not m_Stop
                If NativePoll(fds, 1, 50) > 0 AndAlso Not m_Stop Then
                    Dim count As Integer = NativeRead(fds.Fd, chunk, New IntPtr(chunk.Length)).ToInt32
                    If count <= 0 Then Threading.Thread.Sleep(50) : Continue While
                    Dim waiting As Integer
                    SyncLock m_Received
                        For i As Integer = 0 To count - 1
                            m_Received.Add(chunk(i))
                        Next
                        waiting = m_Received.Count
                    End SyncLock
                    If waiting >= ReceivedBytesThreshold Then RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs)
                End If
            End While
        End Sub

        Public Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim part(count - 1) As Byte
            Array.Copy(buffer, offset, part, 0, count)
            If NativeWrite(m_Fd, part, New IntPtr(count)).ToInt32 <> count Then Throw New IOException("Cannot write to " & PortName)
        End Sub

        Public Sub Write(ByVal text As String)
            Dim bytes() As Byte = Global.System.Text.Encoding.ASCII.GetBytes(text)
            Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>
        ''' A closed port returns the count of held bytes here. The .NET property throws
        ''' InvalidOperationException instead.
        ''' </summary>
        Public ReadOnly Property BytesToRead() As Integer
            Get
                SyncLock m_Received
                    Return m_Received.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' With nothing waiting, m_Received(0) throws ArgumentOutOfRangeException here. The .NET
        ''' ReadChar blocks until a character arrives or ReadTimeout expires.
        ''' </summary>
        Public Function ReadChar() As Integer
            SyncLock m_Received
                Dim first As Integer = m_Received(0)
                m_Received.RemoveAt(0)
                Return first
            End SyncLock
        End Function

        Public Function ReadExisting() As String
            SyncLock m_Received
                Dim text As String = Global.System.Text.Encoding.ASCII.GetString(m_Received.ToArray)
                m_Received.Clear()
                Return text
            End SyncLock
        End Function

        ''' <summary>
        ''' Drops what waits here and in the tty's own input queue.
        ''' </summary>
        Public Sub DiscardInBuffer()
            ' On a closed port this only clears the held bytes. The .NET method throws
            ' InvalidOperationException.
            SyncLock m_Received
                If IsOpen Then tcflush(m_Fd, 0)
                m_Received.Clear()
            End SyncLock
        End Sub
    End Class
End Namespace
