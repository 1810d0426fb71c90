Imports Nordatix.MiniFramework.Data

''' <summary>The test database's settings, from BACKEND_TEST_DB with a localhost default.</summary>
Friend Module TestDatabase

    Friend ReadOnly Property ConnectionString As String
        Get
            ' BACKEND_TEST_DB overrides the default; an empty value counts as unset.
            Dim value As String = Environment.GetEnvironmentVariable("BACKEND_TEST_DB")
            If String.IsNullOrEmpty(value) Then
                value = "Server=127.0.0.1;Port=3306;Database=backend_test;Uid=backend;Pwd=backend;SslMode=None"
            End If
            Return value
        End Get
    End Property

    ''' <summary>A connected MySql_db_class with a fresh table: id (auto-increment key), name.</summary>
    Friend Function WithTable(ByVal table As String, ByVal ParamArray names As String()) As MySql_db_class
        ' Dropping and recreating the table gives every test known rows. Ids are 1, 2, … in the
        ' order of names, and each name is placed between single quotes as it is, so it must not
        ' contain one.
        Dim db As New MySql_db_class()
        db.SetConnString(ConnectionString)
        Assert.True(db.Query("DROP TABLE IF EXISTS " & table, QueryType.NonQuery))
        Assert.True(db.Query("CREATE TABLE " & table & " (id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(20))", QueryType.NonQuery))
        For Each name As String In names
            Assert.True(db.Query("INSERT INTO " & table & " (name) VALUES ('" & name & "')", QueryType.NonQuery))
        Next
        Return db
    End Function

End Module
