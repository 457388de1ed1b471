Module Module1

    Sub Main()
        ' Build the Command and the Connection using T-SQL.
        Dim conn As New System.Data.SqlClient.SqlConnection _
        ("server=.;database=Northwind;uid=sa;pwd=<password>")
        
        Dim _ 
            cmd As New System.Data.SqlClient.SqlCommand _
        ("SELECT RegionID, RegionDescription FROM Region")

        ' Now, build the Command and the Connection using a SqlDataAdapter.
        Dim adp As New System.Data.SqlClient.SqlDataAdapter(cmd)
        ' The command has no connection until here; Fill fails without one.
        adp.SelectCommand.Connection = conn

        ' Return the result in a DataSet.
        Dim ds As New DataSet
        ' Fill opens the closed connection and closes it again; rows go into a table named
        ' "Region".
        adp.Fill(ds, "Region")
        Console.WriteLine(ds.GetXml())
    End Sub

End Module
