
''' <summary>
''' Checks that starting through Harness creates zenleVik.db3 with 1996 HourlyData columns, logs
''' zero records and listens on the configured UDP port.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartCreatesDatabaseAndListensOnTheConfiguredPort()
        Using h As New Harness
            Assert.True(File.Exists(Path.Combine(h.Folder, "zenleVik.db3")))
            Assert.Equal(1996L, h.Query("SELECT COUNT(*) FROM pragma_table_info('HourlyData')")(0))
            Assert.True(h.Logged("Database contains 0 records"))
            Assert.True(h.Logged("Listening on UDP Port " & h.Port))
        End Using
    End Sub

End Class
