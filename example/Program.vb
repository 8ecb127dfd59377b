Imports System.IO
Imports System.Windows.Forms
Imports CL

' Uses CL as the arithmetic-practice program does, and prints what each call gives.
Module Program
    Sub Main()
        Dim common As New CommonCode()
        Dim form As New Form()
        Dim combo As New ComboBox()
        Dim D1 As New Label(), D2 As New Label(), D3 As New Label()
        ' A form gives the combo box a binding context, which data-bound items need.
        form.Controls.AddRange(New Control() {combo, D1, D2, D3})

        common.BindDropDown("Levels", combo)
        ' Each bound item is a DataRowView with Name and Id columns, and each Id goes to
        ' getDividendDivisor.
        For Each level As DataRowView In combo.Items
            Console.WriteLine("{0} ({1}): {2}", level("Name"), level("Id"), common.getDividendDivisor(level("Id")))
        Next

        Dim answer As Long
        ' The labels get row 1's operands and operator, and the result comes back through answer.
        common.getRandomNo("Problems", 1, D1, D2, D3, answer)
        Console.WriteLine("Row 1: {0} {1} {2} = {3}", D1.Text, D2.Text, D3.Text, answer)

        ' Disposing the writer flushes the entry before the file is read back.
        Using w As New StreamWriter("log.txt")
            common.Log("Practice started", w)
        End Using
        Using r As New StreamReader("log.txt")
            common.DumpLog(r)
        End Using

        Console.WriteLine("Internet connection: {0}", common.getInternetConnection())
    End Sub
End Module
