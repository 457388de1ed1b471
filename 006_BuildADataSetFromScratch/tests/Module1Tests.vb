''' <summary>
''' Captures what the example's Main prints and checks it is exactly one ID line, one name line and
''' a separator.
''' </summary>
Public Class Module1Tests

    <Fact>
    Public Sub MainPrintsTheOneAuthorRow()
        Dim output As New StringWriter()
        Dim original As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            BuildADataSetFromScratch.Module1.Main()
        Finally
            Console.SetOut(original)
        End Try
        ' Stripping vbCr lets either line ending match.
        Assert.Equal("ID = 1" & vbLf & "NAME = Alex Sample" & vbLf & "-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-" & vbLf, output.ToString().Replace(vbCr, ""))
    End Sub

End Class
