' Needs the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433 and a display (Xvfb). Region 1 is left alone for
' 005's test, which may run at the same time.
Public Class FrmMainTests
    Implements IDisposable

    Private ReadOnly form As New DataGridExample.frmMain()

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        Sql("UPDATE Region SET RegionID = 3, RegionDescription = 'Northern' WHERE RegionID IN (3, 30)")
        Sql("UPDATE Region SET RegionDescription = 'Western' WHERE RegionID = 2")
    End Sub

    Private ReadOnly Property Grid As DataTable
        Get
            Return CType(form.dgRegions.DataSource, DataTable)
        End Get
    End Property

    ' What a fresh query of the database sees, as "id=description;" pairs.
    Private Shared Function Sql(ByVal statement As String) As String
        Using cn As New SqlConnection("server=.;database=Northwind;uid=sa;pwd=YOUR_PASSWORD"), cmd As New SqlCommand(statement, cn)
            cn.Open()
            Dim result As String = ""
            Using reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    result &= reader(0) & "=" & reader(1) & ";"
                End While
            End Using
            Return result
        End Using
    End Function

    <Fact>
    Public Sub LoadShowsTheRegionsAndApplyWithoutEditsSendsNothing()
        Assert.Equal(4, Grid.Rows.Count)
        Assert.Equal("Western", Grid.Rows(1)("RegionDescription"))
        Sql("UPDATE Region SET RegionDescription = 'Changed elsewhere' WHERE RegionID = 2")
        form.btnApply.PerformClick()
        Assert.Contains("2=Changed elsewhere;", Sql("SELECT RegionID, RegionDescription FROM Region"))
    End Sub

    <Fact>
    Public Sub ApplyWritesEditsFindingRowsByTheirOriginalId()
        Grid.Rows(1)("RegionDescription") = "West"
        Grid.Rows(2)("RegionID") = 30
        form.btnApply.PerformClick()
        Assert.Equal("2=West;4=Southern;30=Northern;", Sql("SELECT RegionID, RegionDescription FROM Region WHERE RegionID <> 1 ORDER BY RegionID"))

        ' A second click must not send the first edits again over a change made elsewhere.
        Sql("UPDATE Region SET RegionDescription = 'Changed elsewhere' WHERE RegionID = 2")
        form.btnApply.PerformClick()
        Assert.Contains("2=Changed elsewhere;", Sql("SELECT RegionID, RegionDescription FROM Region"))
    End Sub

End Class
