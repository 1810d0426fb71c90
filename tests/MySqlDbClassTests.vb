Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports Nordatix.MiniFramework.Data

Public Class MySqlDbClassTests

    <Fact>
    Public Sub QueryWalksRecordsAndResultSets()
        ' WithTable seeds only "ann", so the insert below brings the table to three rows with ids
        ' 1 to 3.
        Using db As MySql_db_class = WithTable("walk", "ann")
            Dim states As New List(Of ConnectionState)
            AddHandler db.OnConnectionStateChange, Sub(sender, e) states.Add(e.CurrentState)
            Assert.True(db.Query("INSERT INTO walk (name) VALUES ('bob'), ('cy')", QueryType.NonQuery))
            Assert.Equal(2, db.AffectedRow)
            Assert.True(db.HasRows())

            ' Two result sets: NextRecord walks the rows of the first, and NextResulset moves to
            ' the one-row second set.
            Assert.True(db.Query("SELECT id, name FROM walk ORDER BY id; SELECT 'x' AS v", QueryType.DataReader, CommandBehavior.Default))
            Assert.True(db.HasRows())
            Assert.True(db.NextRecord())
            ' Row counts from 1 once the first NextRecord has run. f through the interface returns
            ' the id as the string "1".
            Assert.Equal(1, db.Row)
            Assert.Equal("ann", db.Fetch("name"))
            Assert.Equal("1", DirectCast(db, IDataBase).f(0))
            Assert.True(db.NextRecord())
            Assert.Equal("bob", db.FieldValue("name"))
            Assert.Equal("bob", db.Fetch(1))
            Assert.True(db.NextRecord())
            Assert.False(db.NextRecord())
            Assert.True(db.NextResulset())
            Assert.True(db.NextRecord())
            Assert.Equal("x", db.Fetch("v"))
            Assert.False(db.NextResulset())

            Assert.True(db.QueryCmdScalar("SELECT COUNT(*) FROM walk"))
            ' ScalarValue is compared as the string "3", not as a number.
            Assert.Equal("3", db.ScalarValue)
            ' After Free, the same object accepts a new query, here with the default query type.
            db.Free()
            Assert.True(db.Query("SELECT 1"))
            Assert.Contains(ConnectionState.Open, states)
        End Using
    End Sub

    <Fact>
    Public Sub SeekStopsInsideAndFailsPastTheEnd()
        Using db As MySql_db_class = WithTable("seek", "ann", "bob")
            Assert.True(db.Query("SELECT name FROM seek ORDER BY id"))
            ' Seek counts rows from 1, so 2 lands on bob. The query is run again before the next
            ' checks, and both 3 (past two rows) and 0 are refused.
            Assert.True(db.Seek(2))
            Assert.Equal(2, db.Row)
            Assert.Equal("bob", db.Fetch("name"))
            Assert.True(db.Query("SELECT name FROM seek ORDER BY id"))
            Assert.False(db.Seek(3))
            Assert.False(db.Seek(0))
        End Using
    End Sub

    <Fact>
    Public Sub FillsOnePageAndATable()
        Using db As MySql_db_class = WithTable("fill", "ann", "bob", "cy")
            Dim ds As New DataSet()
            ' The start record 2 counts from 0, so one record from there is the third row, cy.
            Assert.True(db.FillDataSet(ds, "SELECT name FROM fill ORDER BY id", "page", 2, 1))
            Assert.Equal(1, ds.Tables("page").Rows.Count)
            Assert.Equal("cy", ds.Tables("page").Rows(0)("name"))
            Dim dt As New DataTable()
            Assert.True(db.FillDataTable(dt, "SELECT name FROM fill ORDER BY id"))
            Assert.Equal(3, dt.Rows.Count)
            ' The adapter's select command is the same object that GetCommand returns, not a copy.
            Assert.Same(db.GetCommand(), db.GetDataAdapter().SelectCommand)
        End Using
    End Sub

    <Fact>
    Public Sub RunsAStoredProcedureWithAParameter()
        Using db As MySql_db_class = WithTable("proc", "ann", "bob", "cy")
            Assert.True(db.Query("DROP PROCEDURE IF EXISTS names_from", QueryType.NonQuery))
            Assert.True(db.Query("CREATE PROCEDURE names_from(IN first_id INT) SELECT name FROM proc WHERE id >= first_id ORDER BY id", QueryType.NonQuery))
            Dim params As New AdoNetBaseParamCollection From {New MySqlParameter("first_id", 2)}
            ' Passed with a parameter collection, the name is run as a stored procedure. first_id
            ' 2 gives bob then cy, so the table gets 2 rows.
            Assert.True(db.Query("names_from", params))
            Assert.True(db.NextRecord())
            Assert.Equal("bob", db.Fetch("name"))
            Dim dt As New DataTable()
            Assert.True(db.FillDataTable(dt, "names_from", params))
            Assert.Equal(2, dt.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsTheSchemaAndTheServer()
        Using db As MySql_db_class = WithTable("meta", "ann", "bob")
            ' The dictionary maps each attribute to one entry per column in table order: the key
            ' attribute gives PRI for id and an empty entry for name.
            Dim columns As Dictionary(Of String, String()) = db.MetaData("meta", True)
            Assert.Equal({"id", "name"}, columns(StringDecoder.cr("bgBhAG0AZQA=")))
            Assert.Equal({"PRI", ""}, columns("key"))
            Assert.Equal(2, columns("comment").Length)
            Assert.Contains("meta", db.TableNames().Cast(Of String)())
            Assert.Equal("PRIMARY", db.GetDsTableIndexes("meta").Tables(0).Rows(0)("Key_name"))
            ' Two rows were inserted, so the last id is 2.
            Assert.Equal(2, db.LastInsertID("id", "meta"))
            Assert.NotEmpty(db.GetServerVersion())
            ' backend_other must already exist on the server; afterwards DATABASE() reports it.
            Assert.True(db.ChangeDB("backend_other"))
            Assert.True(db.QueryCmdScalar("SELECT DATABASE()"))
            Assert.Equal("backend_other", db.ScalarValue)
        End Using
    End Sub

    ''' <summary>
    ''' The private fields supply the values for the save statements. id and name match columns;
    ''' note does not.
    ''' </summary>
    Private Class Person
        Private id As Integer = 1
        Private name As String = "it's"
        Private note As String = "not a column"
    End Class

    <Fact>
    Public Sub BuildsTheSaveStatements()
        Using db As MySql_db_class = WithTable("save", "ann", "bob")
            ' The city column that Person lacks is added before id, and the assertions show it is
            ' left out of the INSERT while id still comes before name.
            Assert.True(db.Query("ALTER TABLE save ADD COLUMN city VARCHAR(20) AFTER id", QueryType.NonQuery))
            Dim insert As String = db.GetInsertForSave("save", New Person())
            Assert.Contains("save", insert)
            Assert.InRange(insert.IndexOf("id"), 0, insert.IndexOf("name"))
            Assert.DoesNotContain("city", insert)
            Assert.DoesNotContain("note", insert)

            Dim update As String = db.GetUpdateForSave("save", New Person())
            Assert.True(db.Query(db.LockTableWrite("save"), QueryType.NonQuery))
            ' The UPDATE matches one row and renames row 1. The result it's,bob shows the
            ' apostrophe was written without breaking the statement.
            Assert.True(db.Query(update, QueryType.NonQuery))
            Assert.Equal(1, db.AffectedRow)
            Assert.True(db.Query(db.UnLockTableWrite("save"), QueryType.NonQuery))
            Assert.True(db.QueryCmdScalar("SELECT GROUP_CONCAT(name ORDER BY id) FROM save"))
            Assert.Equal("it's,bob", db.ScalarValue)
            ' With False as the third argument, the given condition becomes the WHERE clause.
            Assert.EndsWith(" WHERE id > 5", db.GetUpdateForSave("save", New Person(), False, "id > 5"))
        End Using
    End Sub

    <Fact>
    Public Sub FailuresGiveFalse()
        Using db As New MySql_db_class()
            ' With no connection string set, Query returns False instead of throwing.
            Assert.False(db.Query("SELECT 1"))
            db.SetConnString("127.0.0.1", "backend_test")
            ' The host and database overload puts the database name into the private
            ' _connectionString, which is read here by reflection.
            Assert.Contains("backend_test", CStr(GetType(MySql_db_class).GetField("_connectionString", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(db)))
            db.SetConnString(ConnectionString)
            Assert.False(db.Query(""))
            Assert.False(db.QueryCmdScalar(""))
            Assert.False(db.Query("SELECT FROM nowhere"))
            Assert.False(db.FillDataTable(New DataTable(), "SELECT FROM nowhere"))
        End Using
    End Sub

End Class
