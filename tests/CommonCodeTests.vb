Imports System.IO
Imports System.Windows.Forms
Imports CL
Imports Xunit

' One class, so the tests that make controls run one at a time.
Public Class CommonCodeTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so this field starts fresh in every test.
    ''' </summary>
    Private ReadOnly common As New CommonCode()

    <Fact>
    Public Sub BindDropDownShowsNamesWithIdsAsValues()
        Dim form As New Form()
        Dim combo As New ComboBox()
        form.Controls.Add(combo)
        common.BindDropDown("Levels", combo)
        Assert.Equal(3, combo.Items.Count)
        Assert.Equal("Level 1", combo.Text)
        Assert.Equal("11", combo.SelectedValue)
        ' An unknown source name fails with FileNotFoundException.
        Assert.Throws(Of FileNotFoundException)(Sub() common.BindDropDown("Missing", combo))
    End Sub

    <Fact>
    Public Sub GetRandomNoFillsLabelsAndAnswerFromOneRow()
        Dim D1 As New Label(), D2 As New Label(), D3 As New Label()
        Dim answer As Long
        common.getRandomNo("Problems", 1, D1, D2, D3, answer)
        ' Row 1 holds 56 / 8, and answer gets the quotient 7.
        Assert.Equal({"56", "/", "8"}, {D1.Text, D2.Text, D3.Text})
        Assert.Equal(7L, answer)
        Assert.Throws(Of IndexOutOfRangeException)(Sub() common.getRandomNo("Problems", 2, D1, D2, D3, answer))
        ' The failed call for row 2 leaves answer unchanged.
        Assert.Equal(7L, answer)
    End Sub

    <Fact>
    Public Sub LogWritesADatedEntry()
        Dim w As New StringWriter()
        common.Log("Practice started", w)
        Dim entry As String = w.ToString()
        Assert.StartsWith(vbCrLf + "Log Entry : ", entry)
        Assert.Contains(DateTime.Now.ToLongDateString(), entry)
        Assert.Contains("  :Practice started", entry)
        ' The expected shape is a leading CRLF, a header with the long date, the message after two
        ' spaces and a colon, then a closing dashed line.
        Assert.EndsWith("-------------------------------" + Environment.NewLine, entry)
    End Sub

    <Fact>
    Public Sub DumpLogEchoesEveryLine()
        Dim original As TextWriter = Console.Out
        Dim echoed As New StringWriter()
        Console.SetOut(echoed)
        Try
            ' The input uses a bare LF and has no final newline, yet each line is echoed with
            ' Environment.NewLine.
            common.DumpLog(New StreamReader(New MemoryStream(Text.Encoding.UTF8.GetBytes("one" & vbLf & "two"))))
        Finally
            ' Finally restores the console even if DumpLog throws.
            Console.SetOut(original)
        End Try
        Assert.Equal("one" + Environment.NewLine + "two" + Environment.NewLine, echoed.ToString())
    End Sub

    <Fact>
    Public Sub GetDividendDivisorGivesProductOfItsOperandsForEachLevel()
        ' The tens digit of each serial runs from 1 to 6, and the units digit runs from 1 up to
        ' the tens digit. Each result splits on # into a product and its two factors, for example
        ' 56#8#7.
        For Each serial In {11, 21, 22, 31, 32, 33, 41, 42, 43, 44, 51, 52, 53, 54, 55, 61, 62, 63, 64, 65, 66}
            Dim parts() As String = common.getDividendDivisor(serial).Split("#"c)
            Assert.Equal(CLng(parts(1)) * CLng(parts(2)), CLng(parts(0)))
        Next
    End Sub

    <Fact>
    Public Sub GetDividendDivisorRepeatsTheLastProblemForAnUnknownSerial()
        ' A fresh instance answers an unknown serial with 0#0#0, and afterwards it repeats the
        ' last result given.
        Assert.Equal("0#0#0", New CommonCode().getDividendDivisor(99))
        Dim last As String = common.getDividendDivisor(22)
        Assert.Equal(last, common.getDividendDivisor(99))
    End Sub

    <Fact>
    Public Sub GetInternetConnectionIsFalseWithoutInternet()
        ' This passes only on a machine with no internet connection.
        Assert.False(common.getInternetConnection())
    End Sub
End Class
