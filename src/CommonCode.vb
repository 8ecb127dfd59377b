' Loads combo-box lists and question text from XML files in an Xml folder relative to the working
' directory, writes and echoes simple log entries, produces random multiplication pairs chosen by
' a two-digit code, and pings a public host to test connectivity. The methods work independently
' except getDividendDivisor, which keeps its operands and product in instance fields and reuses
' one random source across calls.
Imports System.IO
Imports System.Xml
Imports System.Net.NetworkInformation
Imports System.Windows.Forms

Public Class CommonCode

    ''' <summary>
    ''' Last operands and product from getDividendDivisor; they persist between calls and start at
    ''' zero.
    ''' </summary>
    Private RandomNoI, RandomNoII, Result As Long
    ''' <summary>
    ''' Created once per instance, so every call to getDividendDivisor draws from the same sequence.
    ''' </summary>
    Dim Rand As New Random()

    ''' <summary>
    ''' Reads Xml/&lt;xmlFile&gt;.xml into a DataSet and binds only its first table, whose rows must
    ''' carry Name and Id columns; a missing file raises an exception to the caller.
    ''' </summary>
    Public Sub BindDropDown(ByVal xmlFile As String, ByVal Combo As ComboBox)

        Using xmlr As XmlTextReader = New XmlTextReader("Xml/" + xmlFile + ".xml")
            ' Stops the reader from fetching external DTDs or entities named in the file.
            xmlr.XmlResolver = Nothing
            Dim ds As New DataSet

            ds.ReadXml(xmlr)
            Combo.DataSource = ds.Tables(0)
            Combo.DisplayMember = "Name"
            Combo.ValueMember = "Id"
        End Using
    End Sub
    ''' <summary>
    ''' RandomNo is a zero-based row index used for the D1, D2, D3 and Ans tables alike, so their
    ''' rows must be in matching order; an index past any table's last row throws, and Ans must
    ''' parse as a whole number for CLng.
    ''' </summary>
    Public Sub getRandomNo(ByVal xmlFile As String, ByVal RandomNo As Integer, ByRef D1 As Label, ByRef D2 As Label, ByRef D3 As Label, ByRef Ans As Long)
        Using xmlr As XmlTextReader = New XmlTextReader("Xml/" + xmlFile + ".xml")
            xmlr.XmlResolver = Nothing
            Dim ds As New DataSet

            ds.ReadXml(xmlr)
            D1.Text = ds.Tables("D1").Rows(RandomNo).Item(0).ToString().Trim()
            D2.Text = ds.Tables("D2").Rows(RandomNo).Item(0).ToString().Trim()
            D3.Text = ds.Tables("D3").Rows(RandomNo).Item(0).ToString().Trim()
            ' Ans is assigned last, so it keeps its earlier value if any step fails; the error
            ' reaches the caller, and labels already set keep their new text.
            Ans = CLng(ds.Tables("Ans").Rows(RandomNo).Item(0).ToString().Trim())
        End Using
    End Sub
    ''' <summary>
    ''' Writes one entry block: a header with the current long time and long date, a marker line,
    ''' the message, then a dashed separator. The writer is neither flushed nor closed here, so the
    ''' caller owns it.
    ''' </summary>
    Public Sub Log(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbCrLf + "Log Entry : ")
        w.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString())
        w.WriteLine("  :")
        w.WriteLine("  :{0}", logMessage)
        w.WriteLine("-------------------------------")
    End Sub
    ''' <summary>
    ''' Echoes each remaining line to the console until ReadLine returns Nothing at end of stream;
    ''' the reader stays open.
    ''' </summary>
    Public Sub DumpLog(ByVal r As StreamReader)
        Dim line As String
        line = r.ReadLine()
        While Not line Is Nothing
            Console.WriteLine(line)
            line = r.ReadLine()
        End While
    End Sub
    ''' <summary>
    ''' In serial, the first digit is the digit count of the product and the second the digit count
    ''' of RandomNoI, since Random.Next excludes its upper bound: case 31 picks RandomNoI from 4 to
    ''' 8 and RandomNoII from 33 to 98, so products run from 132 to 784. The result reads
    ''' product#RandomNoI#RandomNoII, e.g. serial 22 with 15 and 3 gives 45#15#3.
    ''' </summary>
    Public Function getDividendDivisor(ByVal serial As Integer) As String

        Try
            ' A serial matching no case leaves all three fields unchanged, so the string repeats
            ' the previous result, or 0#0#0 on the first call.
            Select Case (serial)
                Case 11
                    RandomNoI = Rand.Next(2, 4)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
                Case 21
                    RandomNoI = Rand.Next(2, 9)
                    RandomNoII = Rand.Next(5, 9)
                    Result = RandomNoI * RandomNoII
                Case 22

                    RandomNoI = Rand.Next(11, 33)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
                Case 31

                    RandomNoI = Rand.Next(4, 9)
                    RandomNoII = Rand.Next(33, 99)
                    Result = RandomNoI * RandomNoII
                Case 32

                    RandomNoI = Rand.Next(34, 99)
                    RandomNoII = Rand.Next(3, 9)
                    Result = RandomNoI * RandomNoII
                Case 33

                    RandomNoI = Rand.Next(111, 333)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
                Case 41

                    RandomNoI = Rand.Next(4, 9)
                    RandomNoII = Rand.Next(333, 999)
                    Result = RandomNoI * RandomNoII
                Case 42

                    RandomNoI = Rand.Next(34, 99)
                    RandomNoII = Rand.Next(33, 99)
                    Result = RandomNoI * RandomNoII
                Case 43

                    RandomNoI = Rand.Next(334, 999)
                    RandomNoII = Rand.Next(3, 9)
                    Result = RandomNoI * RandomNoII
                Case 44

                    RandomNoI = Rand.Next(1111, 3333)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
                Case 51

                    RandomNoI = Rand.Next(4, 9)
                    RandomNoII = Rand.Next(3333, 9999)
                    Result = RandomNoI * RandomNoII
                Case 52

                    RandomNoI = Rand.Next(34, 99)
                    RandomNoII = Rand.Next(333, 999)
                    Result = RandomNoI * RandomNoII
                Case 53

                    RandomNoI = Rand.Next(334, 999)
                    RandomNoII = Rand.Next(33, 99)
                    Result = RandomNoI * RandomNoII
                Case 54

                    RandomNoI = Rand.Next(3334, 9999)
                    RandomNoII = Rand.Next(3, 9)
                    Result = RandomNoI * RandomNoII
                Case 55

                    RandomNoI = Rand.Next(11111, 33333)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
                Case 61

                    RandomNoI = Rand.Next(4, 9)
                    RandomNoII = Rand.Next(33333, 99999)
                    Result = RandomNoI * RandomNoII
                Case 62

                    RandomNoI = Rand.Next(34, 99)
                    RandomNoII = Rand.Next(3333, 9999)
                    Result = RandomNoI * RandomNoII
                Case 63

                    RandomNoI = Rand.Next(334, 999)
                    RandomNoII = Rand.Next(333, 999)
                    Result = RandomNoI * RandomNoII
                Case 64

                    RandomNoI = Rand.Next(3334, 9999)
                    RandomNoII = Rand.Next(33, 99)
                    Result = RandomNoI * RandomNoII
                Case 65

                    RandomNoI = Rand.Next(33334, 99999)
                    RandomNoII = Rand.Next(3, 9)
                    Result = RandomNoI * RandomNoII
                Case 66

                    RandomNoI = Rand.Next(111111, 333333)
                    RandomNoII = Rand.Next(2, 4)
                    Result = RandomNoI * RandomNoII
            End Select
            Return (Result.ToString + "#" + RandomNoI.ToString + "#" + RandomNoII.ToString)
        Catch ex As Exception
            ' Any exception yields Nothing instead of a string, so callers must handle Nothing.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends one ping with a 32-byte payload and a one-second timeout; only a Success status counts
    ''' as connected, and any exception, such as a failed name lookup, returns False.
    ''' </summary>
    Public Function getInternetConnection() As Boolean
        Try
            Using pingSender As New Ping()
                Dim address As String = "google.co.in"
                Dim buffer As Byte() = New Byte(31) {}
                Dim timeout As Integer = 1000
                Dim options As New PingOptions()
                Dim reply As PingReply = pingSender.Send(address, timeout, buffer, options)
                If reply.Status = IPStatus.Success Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
