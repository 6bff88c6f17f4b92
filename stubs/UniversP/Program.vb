' Stand-in for UniversP.EXE, the suite's print program: prints a text file handed over with /YES /VALGEN="file" to the default printer.
Module Program
    Private lines As New List(Of String)
    Private next_line As Integer
    Private print_font As New Font("Courier New", 9)

    Function Main() As Integer
        Dim file_name As String = Nothing
        For Each arg As String In Environment.GetCommandLineArgs()
            If arg.StartsWith("/VALGEN=", StringComparison.OrdinalIgnoreCase) Then file_name = arg.Substring(8).Trim(""""c)
        Next
        If file_name Is Nothing OrElse Not File.Exists(file_name) Then
            Console.Error.WriteLine("UniversP: no file to print: " & file_name)
            Return 1
        End If
        ' a form feed (Chr(12)) starts a new page; Nothing in lines marks it
        For Each page As String In File.ReadAllText(file_name).Split(ChrW(12))
            If lines.Count > 0 Then lines.Add(Nothing)
            lines.AddRange(page.Replace(vbCrLf, vbLf).Split(ChrW(10)))
        Next
        next_line = 0
        Dim doc As New PrintDocument()
        doc.DocumentName = Path.GetFileName(file_name)
        AddHandler doc.PrintPage, AddressOf Print_Page
        doc.Print()
        Return 0
    End Function

    Private Sub Print_Page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim y As Single = e.MarginBounds.Top
        Dim h As Single = print_font.GetHeight(e.Graphics)
        While next_line < lines.Count AndAlso y + h <= e.MarginBounds.Bottom
            If lines(next_line) Is Nothing Then
                next_line += 1
                Exit While
            End If
            e.Graphics.DrawString(lines(next_line), print_font, Brushes.Black, e.MarginBounds.Left, y)
            y += h
            next_line += 1
        End While
        e.HasMorePages = next_line < lines.Count
    End Sub
End Module
