' Stores hourly rows of 1996 values in the SQLite table HourlyData. The constructor creates the
' table and its DateTime index when absent, then reads the row count. Callers fill Record and call
' InsertRow to write it as one row, and Clear empties the table. The one connection is opened and
' closed around each operation rather than held open.
Imports System.Data.SQLite
Imports System.Text

Public Class evnoRenDB
    Public DateTime As Double
    Public Year As Integer
    Public Month As Integer
    Public Day As Integer
    Public Hour As Integer


    ''' <summary>
    ''' One slot per table column, in column order: 5 date columns, then 10 for each of 199
    ''' channels, then Validated, so 5 + 1990 + 1 = 1996 slots, indices 0 to 1995. Channel n starts
    ''' at index 5 + (n - 1) * 10, so channel 3 starts at 25.
    ''' </summary>
    Public Record(1995) As Object
    Public DbFileLocation As Object
    Public RecordCount As Integer

    Private conn As SQLiteConnection

    Sub Clear()
        Dim cmd As SQLiteCommand
        conn.Open()
        cmd = New SQLiteCommand("DELETE FROM HourlyData", conn)
        Try
            cmd.ExecuteNonQuery()
        Finally
            conn.Close()
        End Try
    End Sub


    Public Function InsertRow() As Integer
        ' Up to five attempts; each failure is logged and the whole statement is rebuilt. If all
        ' five fail, the function ends without Return and so yields 0.
        Dim retries As Integer = 5
        While retries > 0
            Try
                retries = retries - 1
                Dim cmd As SQLiteCommand
                Dim sb As New System.Text.StringBuilder
                Dim collect As Integer
                Dim retval As Integer

                ' Values are inlined as text with no column list, so Record must match the table's
                ' 1996 columns one to one. InvariantCulture writes a decimal point rather than a
                ' locale comma, which would split one value into two.
                sb.Append("INSERT OR REPLACE INTO HourlyData VALUES (")
                sb = sb.Append(Convert.ToString(Record(0), Globalization.CultureInfo.InvariantCulture))

                For collect = 1 To 1995
                    sb = sb.Append("," + Convert.ToString(Record(collect), Globalization.CultureInfo.InvariantCulture))
                Next

                sb = sb.Append(")")


                MainForm.tenDebug("Opening Connection")
                conn.Open()
                Dim sql = sb.ToString
                MainForm.tenDebug(sql)
                MainForm.tenDebug("Creating Command")
                cmd = New SQLiteCommand(sql, conn)
                cmd.CommandTimeout = 60
                MainForm.tenDebug("executing the command")
                retval = cmd.ExecuteNonQuery
                MainForm.tenDebug("Insert or Replace result=" & retval.ToString)
                conn.Close()
                Return retval
            Catch ex As Exception
                ' Closing here lets the next attempt's conn.Open succeed on the shared connection.
                If conn.State = ConnectionState.Open Then conn.Close()
                ' Record(0) is read as an OLE Automation date, the value stored in the DateTime
                ' column.
                MainForm.tenLog("InsertRow Failed, Retrying. Record Date: " & Date.FromOADate(Record(0)).ToString & " Ex: " & ex.Message)
            End Try
        End While
        MainForm.tenLog("InsertRow Failed after multiple retries.  Record Date: " & Date.FromOADate(Record(0)).ToString)
    End Function

    Sub New(ByVal DbFullPath As String, ByVal MainForm As frmMain)
        Dim sCreate As New System.Text.StringBuilder
        Dim sqlcmd As SQLiteCommand
        Dim sql As String
        conn = New SQLiteConnection
        conn.ConnectionString = "data source=""" + DbFullPath + """"
        conn.Open()
        sqlcmd = New SQLiteCommand("PRAGMA legacy_file_format = OFF", conn)
        sqlcmd.ExecuteNonQuery()
        'create the HorlyData Table
        sCreate.Clear()
        sCreate = sCreate.Append("CREATE TABLE IF NOT EXISTS HourlyData (")
        sCreate = sCreate.Append("DateTime Real,Year Integer,Month Integer,Day Integer,Hour Integer,")
        ' Each channel gets ten columns named with its two-digit number, so current 7 gives
        ' CH07FirstTime through CH07LastPolarWs; from 100 on the number has three digits, as in
        ' CH100kWs.
        For current As Integer = 1 To 199
            sCreate = sCreate.Append("CH" + Format(current, "00") + "FirstTime Real,CH" + Format(current, "00") + "LastTime Real,")
            sCreate = sCreate.Append("CH" + Format(current, "00") + "FirstSecs Integer,CH" + Format(current, "00") + "LastSecs Integer,")
            sCreate = sCreate.Append("CH" + Format(current, "00") + "kWs Real,CH" + Format(current, "00") + "PolarkWs Real,")
            sCreate = sCreate.Append("CH" + Format(current, "00") + "FirstWs Real,CH" + Format(current, "00") + "LastWs Real,")
            sCreate = sCreate.Append("CH" + Format(current, "00") + "FirstPolarWs Real,CH" + Format(current, "00") + "LastPolarWs Real,")
        Next
        sCreate = sCreate.Append("Validated Integer")
        sCreate = sCreate.Append(")")
        sql = sCreate.ToString

        sqlcmd = New SQLiteCommand(sql, conn)
        sqlcmd.ExecuteNonQuery()
        conn.Close()

        MainForm.tenDebug("Adding Index if it does not exist")
        conn.Open()
        sqlcmd = New SQLiteCommand("CREATE  INDEX IF NOT EXISTS HourlyDataIndex ON HourlyData ( DateTime ASC )", conn)
        sqlcmd.ExecuteNonQuery()
        conn.Close()
        MainForm.tenDebug("Finished Adding Index")

        conn.Open()
        sqlcmd = New SQLiteCommand("SELECT COUNT(*) FROM HourlyData", conn)
        ' ExecuteScalar returns the count as an Object, which is narrowed to Integer here.
        Me.RecordCount = sqlcmd.ExecuteScalar()
        conn.Close()

    End Sub

End Class
