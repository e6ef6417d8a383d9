'Stand-in for the controller module and the Windows USB HID link to it, neither of which can be had here.
'It plays the module: it holds registers and status bits and answers the Modbus frames that ReadWriteData
'sends about 100 ms after each request, as a device on a link does. Function 3 reads holding registers,
'6 writes one register (the reply echoes the request), 1 reads status bits; a frame whose CRC is wrong,
'or with another function, gets no answer. The module password (register 4118) is 1234.
Module USB_HID
    Private ReadOnly Registers(65535) As UShort
    Private ReadOnly Bits(65535) As Boolean
    Private Reply() As Byte             'the answer to the last request, Nothing while there is none
    Private ReplyTime As Date           'when the answer has crossed the link

    Sub New()
        Dim realTime() As UShort = {2301, 2298, 2305, 3985, 3990, 3978, 5000, 152, 13, 850, 1500, 120,
                                    118, 121, 46, 275, 1420, 12, 3, 65, 80, 1, 2, 5}
        Dim config() As UShort = {1, 2, 30, 10, 5, 600, 60, 15, 200, 1000, 1002, 998, 1001, 999, 1000, 1003,
                                  997, 1000, 1000, 1000, 8, 3, 1234}
        realTime.CopyTo(Registers, 0)
        config.CopyTo(Registers, 4096)
        Registers(4119) = 1520          'running hours
        Registers(4120) = 37            'running minutes
        Bits(0) = True
    End Sub

    'Takes a request frame; returns the number of bytes sent (0 = not sent).
    Public Function WriteReport(ByVal frame() As Byte) As Integer
        Dim length As Integer = frame.Length
        Reply = Nothing
        If length < 8 OrElse Crc(frame, length - 2) <> frame(length - 2) + frame(length - 1) * 256 Then Return length
        Dim start As Integer = frame(2) * 256 + frame(3)
        Dim count As Integer = frame(4) * 256 + frame(5)
        Dim answer As New List(Of Byte) From {frame(0), frame(1)}
        Select Case frame(1)
            Case 3
                answer.Add(count * 2)
                For i = start To start + count - 1
                    answer.Add(Registers(i) >> 8)
                    answer.Add(Registers(i) And &HFF)
                Next
            Case 6
                Registers(start) = count
                answer.AddRange({frame(2), frame(3), frame(4), frame(5)})
            Case 1
                answer.Add((count + 7) \ 8)
                For i = 0 To count - 1 Step 8
                    Dim packed As Integer = 0
                    For bit = 0 To Math.Min(7, count - 1 - i)
                        If Bits(start + i + bit) Then packed = packed Or (1 << bit)
                    Next
                    answer.Add(packed)
                Next
            Case Else
                Return length
        End Select
        Dim check As UShort = Crc(answer.ToArray, answer.Count)
        answer.Add(check And &HFF)
        answer.Add(check >> 8)
        Reply = answer.ToArray
        ReplyTime = Now.AddMilliseconds(100)
        Return length
    End Function

    'Copies the answer into buffer once it has arrived; False while there is none.
    Public Function ReadReport(ByVal buffer() As Byte) As Boolean
        If Reply Is Nothing OrElse Now < ReplyTime Then Return False
        Array.Copy(Reply, buffer, Math.Min(Reply.Length, buffer.Length))
        Reply = Nothing
        Return True
    End Function

    'Modbus CRC-16 (polynomial A001, starting at FFFF) of the first count bytes.
    Private Function Crc(ByVal data() As Byte, ByVal count As Integer) As UShort
        Dim value As Integer = &HFFFF
        For i = 0 To count - 1
            value = value Xor data(i)
            For bit = 1 To 8
                value = If((value And 1) = 1, (value >> 1) Xor &HA001, value >> 1)
            Next
        Next
        Return value
    End Function
End Module
