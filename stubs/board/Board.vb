' Stand-in for the FCx counter board, a USB HID device (see README and board-protocol.md): it plays
' one board of the type given, with the readings given, reading the program's 65-byte reports on
' standard input and writing its 65-byte answers on standard output. stubs/board.sh puts it behind
' a pty in the folder that the HID replacement reads.
' usage: board HF|VHF|2CH|FC4|FC5 [frequencyHz] [signal] [adcSample]
Imports System.Globalization

Module Board

    Const REPORT_LENGTH As Integer = 65

    Sub Main(ByVal args() As String)
        Dim types() As String = {"HF", "VHF", "2CH", "FC4", "FC5"}
        Dim names() As String = {"FC3", "FC3_VHF", "FC3_2CH", "FC4", "FC5"}
        Dim type As Integer = Array.IndexOf(types, If(args.Length > 0, args(0).ToUpperInvariant(), ""))
        If type < 0 Then
            Console.Error.WriteLine("usage: board HF|VHF|2CH|FC4|FC5 [frequencyHz] [signal] [adcSample]")
            Environment.Exit(2)
        End If
        Dim frequency As Integer = If(args.Length > 1, Integer.Parse(args(1), CultureInfo.InvariantCulture), 10000000)
        Dim signal As Integer = CInt(If(args.Length > 2, Double.Parse(args(2), CultureInfo.InvariantCulture), -10.0) * 1000)
        Dim sample As Integer = If(args.Length > 3, Integer.Parse(args(3), CultureInfo.InvariantCulture), 820)
        ' FC4 and FC5 put two counter bytes after the leading ':' of every answer but :12.
        Dim lead() As Byte = New Byte(If(type >= 3, 1, -1)) {}
        Dim mode As Byte = 0
        Dim volt As Byte = 0
        ' What the program writes, and the start-up defaults: gate +5 and fine +50 (both 0), no
        ' offsets, autorange 100 kHz, 55 MHz and 50 MHz, an empty signal table.
        Dim gate() As Byte = {5, 50}
        Dim offsets(7) As Byte
        Dim autorange() As Byte = BitConverter.GetBytes(100000).Concat(BitConverter.GetBytes(55000000)).Concat(BitConverter.GetBytes(50000000)).ToArray()
        Dim table(15)() As Byte
        For slot As Integer = 0 To 15
            table(slot) = New Byte(15) {}
        Next

        Dim input As IO.Stream = Console.OpenStandardInput()
        Dim output As IO.Stream = Console.OpenStandardOutput()
        Dim report(REPORT_LENGTH - 1) As Byte
        Do While ReadReport(input, report)
            Dim answer As IEnumerable(Of Byte) = Nothing
            Dim colon() As Byte = {Asc(":")}
            Select Case Text.Encoding.ASCII.GetString(report, 1, 3)
                Case ":99"
                    answer = colon.Concat(lead).Concat(Text.Encoding.ASCII.GetBytes("99 ID " & names(type).PadRight(10) & " 01.01" & vbCr))
                Case ":12"
                    answer = New Byte() {Asc(":"), 1, 7, 0}.Concat(BitConverter.GetBytes(frequency)).Concat(BitConverter.GetBytes(signal)) _
                        .Concat({mode, volt, 0, 0, CByte(sample And 255), CByte(sample >> 8), 13})
                Case ":22"
                    mode = If(mode = 2, CByte(0), CByte(2))
                Case ":23"
                    volt = CByte((volt + 1) Mod 6)
                Case ":30"
                    answer = colon.Concat(lead).Concat(gate)
                Case ":31"
                    gate = report.Skip(4).Take(2).ToArray()
                Case ":32"
                    answer = colon.Concat(lead).Concat(offsets)
                Case ":33"
                    offsets = report.Skip(4).Take(8).ToArray()
                Case ":34"
                    answer = colon.Concat(lead).Concat(autorange)
                Case ":35"
                    autorange = report.Skip(4).Take(12).ToArray()
                Case ":36"
                    answer = colon.Concat(lead).Concat(table(report(4) And 15))
                Case ":37"
                    table(report(4) And 15) = report.Skip(5).Take(16).ToArray()
            End Select
            If answer IsNot Nothing Then
                Dim reply(REPORT_LENGTH - 1) As Byte
                answer.ToArray().CopyTo(reply, 1)
                output.Write(reply, 0, REPORT_LENGTH)
                output.Flush()
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Reads one whole report; False at the end of the input.
    ''' </summary>
    Private Function ReadReport(ByVal input As IO.Stream, ByVal report() As Byte) As Boolean
        Dim count As Integer = 0
        Do While count < report.Length
            Dim n As Integer = input.Read(report, count, report.Length - count)
            If n <= 0 Then Return False
            count += n
        Loop
        Return True
    End Function

End Module
