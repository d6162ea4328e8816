Imports System.Data.Odbc
Imports System.Reflection

Public Class DebtorDataAccessTests
    ''' <summary>
    ''' On an open connection to the test server, the digits stand-in's SQL is refused; ReadScalar
    ''' passes that error on instead of handing back Nothing as if the lookup had succeeded.
    ''' </summary>
    <Fact>
    Public Sub ReadScalarPassesOnAQueryError()
        Using connection As New OdbcConnection("Driver={PostgreSQL Unicode};Server=127.0.0.1;Port=5432;Database=postgres;Uid=postgres")
            connection.Open()
            Dim access As New DebtorDataAccess
            GetType(DebtorDataAccess).GetField("dbConnection", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(access, connection)

            Assert.Throws(Of OdbcException)(Function() access.ReadScalar(Of String)("case", 42))
        End Using
    End Sub
End Class
