''' <summary>
''' Builds an in-memory DataSet named VSM with one Authors table, holding an auto-numbered ID column
''' and a name column, adds one author row, then prints each row's values to the console.
''' </summary>
Module Module1

    Sub Main()
        Dim DataColumnID As New DataColumn( _
              "ID_AUTHOR", _
              Type.GetType("System.Int32"))
        DataColumnID.AutoIncrement = True
        ' With seed 1 and the default step, the first row added gets ID 1, which the loop prints.
        DataColumnID.AutoIncrementSeed = 1
        DataColumnID.ReadOnly = True

        Dim DataColumnName As New DataColumn( _
              "NAME", _
              Type.GetType("System.String"))
        DataColumnName.MaxLength = 255

        Dim DataSetVSM As DataSet
        Dim DataTableAuthors As New DataTable("Authors")
        DataTableAuthors.Columns.Add(DataColumnID)
        DataTableAuthors.Columns.Add(DataColumnName)

        DataSetVSM = New DataSet("VSM")
        DataSetVSM.Tables.Add(DataTableAuthors)

        Dim DataRowAuthors As DataRow
        DataRowAuthors = DataSetVSM.Tables("Authors").NewRow()
        ' ID_AUTHOR is left unset because the auto-increment column fills it in.
        DataRowAuthors("NAME") = "Alex Sample"
        ' The loop below sees the row only after this Add.
        DataSetVSM.Tables("Authors").Rows.Add(DataRowAuthors)

        For Each DataRowAuthors In DataSetVSM.Tables("Authors").Rows
            Console.WriteLine("ID = {0}", DataRowAuthors("ID_AUTHOR"))
            Console.WriteLine("NAME = {0}", DataRowAuthors("NAME"))
            Console.WriteLine("-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-")
        Next
    End Sub

End Module
