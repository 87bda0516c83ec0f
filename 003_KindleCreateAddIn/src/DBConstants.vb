Imports System.IO

''' <summary>
''' The add-in's metrics database in the program folder and its queries. SELECT_QUERY's columns are
''' key, name, value and book id, in the order getMetricsString reads them.
''' </summary>
Public Class DBConstants
    Public Shared ReadOnly DB_PATH As String = Path.Combine(KindleAddInUtility.getProgramFolder(), "KindleCreateAddIn.db")
    Public Shared ReadOnly CONNECTION_STRING As String = "Data Source=" & DB_PATH & ";Version=3;"

    Public Const COLUMN_PLACEHOLDER_NAME As String = "@name"
    Public Const COLUMN_PLACEHOLDER_VALUE As String = "@value"
    Public Const COLUMN_PLACEHOLDER_BOOK_ID As String = "@bookId"

    Public Const CREATE_TABLE_QUERY As String = "CREATE TABLE IF NOT EXISTS M_T(Ag INTEGER PRIMARY KEY NOT NULL, Na TEXT, Va TEXT, BI TEXT);"
    Public Const INSERT_QUERY As String = "INSERT INTO M_T(Na, Va, BI) VALUES(@name, @value, @bookId)"
    Public Const SELECT_QUERY As String = "SELECT Ag, Na, Va, BI FROM M_T"
    Public Const TRUNCATE_QUERY As String = "DELETE FROM M_T"
End Class
