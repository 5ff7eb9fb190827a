' Stand-in for the radio module, a device that these machines lack. It plays the module over its
' standard input and output (socat puts them on a pseudo-terminal): "+++" enters configuration
' mode, where the AT commands below are answered. The factory register values come from the
' command line as Name=Value; each command that it gets is printed to standard error.
Module RadioModule
    Private ReadOnly Factory As New Dictionary(Of String, Integer)
    Private ReadOnly Registers As New Dictionary(Of String, Integer)
    Private Output As IO.Stream

    Sub Main(ByVal args() As String)
        For Each arg In args
            Dim couple() As String = arg.Split("="c)
            Factory(couple(0)) = CInt(couple(1))
        Next
        FactoryReset()

        Dim input As IO.Stream = Console.OpenStandardInput()
        Output = Console.OpenStandardOutput()
        Dim configMode As Boolean = False
        Dim line As New Text.StringBuilder
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b = 13 Then
                Console.Error.WriteLine(line.ToString)
                If configMode Then configMode = Answer(line.ToString)
                line.Clear()
            ElseIf b <> 10 Then
                line.Append(ChrW(b))
                If line.ToString.EndsWith("+++") Then
                    Console.Error.WriteLine("+++")
                    line.Clear()
                    configMode = True
                    Send("OK")
                End If
            End If
        Loop
    End Sub

    Private Sub FactoryReset()
        Registers.Clear()
        For Each pair In Factory
            Registers(pair.Key) = pair.Value
        Next
    End Sub

    Private Sub Send(ByVal message As String)
        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(message & vbCr)
        Output.Write(bytes, 0, bytes.Length)
        Output.Flush()
    End Sub

    ''' <summary>
    ''' Answers one command of configuration mode; returns False once ATO leaves that mode.
    ''' </summary>
    Private Function Answer(ByVal command As String) As Boolean
        Select Case command
            Case "ATR"
                FactoryReset()
                Send("OK")
            Case "ATO"
                Send("OK")
                Return False
            Case "AT/S"
                For Each pair In Registers
                    Send(pair.Key & "=" & pair.Value)
                Next
            Case "AT/V"
                Send("Radio module stand-in 1.0")
            Case Else
                Dim couple() As String = command.Split("="c)
                Dim value As Integer
                If couple.Length = 2 AndAlso command.StartsWith("AT") AndAlso Registers.ContainsKey(couple(0).Substring(2)) _
                        AndAlso Integer.TryParse(couple(1), value) Then
                    Registers(couple(0).Substring(2)) = value
                    Send("OK")
                Else
                    Send("ER")
                End If
        End Select
        Return True
    End Function
End Module
