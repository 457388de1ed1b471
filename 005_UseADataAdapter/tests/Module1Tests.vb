' Needs the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433.
Public Class Module1Tests

    ''' <summary>
    ''' Main's console output is captured in a StringWriter, and Finally restores the original
    ''' writer even if Main throws.
    ''' </summary>
    <Fact>
    Public Sub MainPrintsTheRegionsAsXml()
        Dim output As New StringWriter()
        Dim original As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            UseADataAdapter.Module1.Main()
        Finally
            Console.SetOut(original)
        End Try
        Dim xml As String = output.ToString()
        Assert.StartsWith("<NewDataSet>", xml)
        ' Splitting on "<Region>" gives one piece more than there are occurrences, hence the minus
        ' one.
        Assert.Equal(4, xml.Split(New String() {"<Region>"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("<RegionID>1</RegionID>" & Environment.NewLine & "    <RegionDescription>Eastern</RegionDescription>", xml)
    End Sub

End Class
