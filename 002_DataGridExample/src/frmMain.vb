' Loads the Region table into a DataGrid through one SqlDataAdapter and writes edits back when
' Apply is clicked. The Load handler must run first, because it builds the adapter's select and
' update commands and fills the shared DataSet that the Apply handler reads.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private da As SqlDataAdapter
    Private ds As DataSet

    Public Shared Sub Main()
        Application.Run(New frmMain())
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cn As New SqlConnection("server=.;database=Northwind;uid=sa;pwd=YOUR_PASSWORD")
        Dim cmd As New SqlCommand("SELECT RegionID, RegionDescription FROM Region")

        'Set up Data Adapter for fill and update methods
        da = New SqlDataAdapter(cmd)
        da.SelectCommand.Connection = cn

        da.UpdateCommand = New SqlCommand
        da.UpdateCommand.CommandText = "UPDATE Region SET RegionID = @RegionID, RegionDescription = @RegionDescription WHERE (RegionID = @Original_RegionID)"
        da.UpdateCommand.Connection = cn

        da.UpdateCommand.Parameters.Add(New SqlParameter("@RegionID", SqlDbType.Int, 4, "RegionID"))
        da.UpdateCommand.Parameters.Add(New SqlParameter("@RegionDescription", SqlDbType.NVarChar, 50, "RegionDescription"))

        ' Matching on the row's original RegionID lets an edit that changes the key still find its
        ' database row; changing 3 to 7 runs SET RegionID = 7 WHERE RegionID = 3.
        da.UpdateCommand.Parameters.Add(New SqlParameter("@Original_RegionID", SqlDbType.Int, 4, ParameterDirection.Input, False, 0, 0, "RegionID", DataRowVersion.Original, Nothing))

        'Fill Dataset
        ds = New DataSet
        ' Fill opens the closed connection and closes it again afterwards.
        da.Fill(ds)

        'Bind DataGrid
        dgRegions.DataSource = ds.Tables(0)
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'Perform Update
        Dim changes As DataSet = ds.GetChanges
        ' GetChanges returns Nothing when no row was edited, so clicking Apply with no edits does
        ' nothing.
        If changes IsNot Nothing Then
            da.Update(changes)
            ' Update marks only the copied rows as accepted, so the bound DataSet is accepted
            ' here; otherwise the next click would resend the same edits.
            ds.AcceptChanges()
        End If
    End Sub
End Class
