Imports System.IO
Imports System.Text

'Builds the Win32 string resource that ASP.collection_billautomation_aspx reads its longer literal markup from:
'StringResource <markup> <output .res>
Module Program

    Function Main(args As String()) As Integer
        'Each run the page class uses: from after one mark up to the next, padded with spaces to the class's size
        Dim marks() As String = {"EMRPatientRecord.css"" rel=""stylesheet"" type=""text/css"" />", "<link href=""../CSS/jquery-DT-pagination.css""",
                                 "jquery-DT-pagination.css"" rel=""stylesheet"" type=""text/css"" />", "</head>",
                                 "Bill Automation</div>", "<asp:DropDownList ID=""cmbCustomer""",
                                 "Save [Alt+S]</button>", "</form>"}
        Dim sizes() As Integer = {695, 2843, 503, 277}
        Dim text As String = File.ReadAllText(args(0))
        Dim data As New List(Of Byte)
        For i As Integer = 0 To 3
            Dim first As Integer = text.IndexOf(marks(2 * i)) + marks(2 * i).Length
            Dim run() As Byte = Encoding.UTF8.GetBytes(text.Substring(first, text.IndexOf(marks(2 * i + 1), first) - first))
            If run.Length > sizes(i) Then
                Console.Error.WriteLine(args(0) & ": error: literal run " & (i + 1) & " is " & run.Length & " bytes, over its " & sizes(i))
                Return 1
            End If
            data.AddRange(run)
            data.AddRange(Enumerable.Repeat(CByte(32), sizes(i) - run.Length))
        Next
        'A .res file: the empty entry, then the data as type 0xEBB, id 101
        Using w As New BinaryWriter(File.Create(args(1)))
            For Each entry As Integer() In {New Integer() {0, 0, 0}, New Integer() {data.Count, &HEBB, 101}}
                For Each field As Integer In {entry(0), 32, &HFFFF Or (entry(1) << 16), &HFFFF Or (entry(2) << 16), 0, 0, 0, 0}
                    w.Write(field)
                Next
            Next
            w.Write(data.ToArray())
        End Using
        Return 0
    End Function

End Module
