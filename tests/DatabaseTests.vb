' Runs against the MariaDB database that .ci/run prepares; LANVOBEX_ODBC may name another.
Public Class DatabaseTests
	''' <summary>
	''' GetEnvironmentVariable gives Nothing when the variable is unset, and VB's = treats Nothing
	''' as equal to "", so the built-in default is used. The connection is returned unopened.
	''' </summary>
	Private Shared Function Connect() As OdbcConnection
		Dim strCnn As String = Environment.GetEnvironmentVariable("LANVOBEX_ODBC")
		If strCnn = "" Then
			strCnn = "Driver={MariaDB Unicode};Server=localhost;Database=lanvobex;Uid=lanvobex;Pwd=lanvobex;"
		End If
		Return New OdbcConnection(strCnn)
	End Function

	''' <summary>
	''' Every statement goes through InsertDataMember inside one transaction, and Commit is reached
	''' only if none throws, so a failing statement commits none of them.
	''' </summary>
	Private Shared Sub Execute(ByVal ParamArray strSQL() As String)
		Using oConn As OdbcConnection = Connect()
			oConn.Open()
			Dim objTrans As OdbcTransaction = oConn.BeginTransaction()
			For Each strItem As String In strSQL
				ClassWeb.InsertDataMember(strItem, oConn, objTrans)
			Next
			objTrans.Commit()
		End Using
	End Sub

	''' <summary>
	''' xUnit builds a new instance for each fact, so this clears every row in the ID ranges the
	''' tests use (90 and up, 900 and up) before each one, keeping counts and inserts from depending
	''' on earlier runs.
	''' </summary>
	Public Sub New()
		Execute("Delete From DocumentType Where DocumentTypeID >= 90", "Delete From OrderTransaction Where TransactionID >= 900")
	End Sub

	<Fact> Public Sub ListDataReaderAndListDataMemberReadTheRows()
		Execute("Insert Into DocumentType Values (91, 1, 0, 'A'), (92, 1, 0, 'B')")
		Dim strSQL As String = "Select DocumentTypeHeader From DocumentType Where DocumentTypeID In (91, 92) Order By DocumentTypeID"
		Using oConn As OdbcConnection = Connect()
			' The connection was never opened here, so the test relies on ListDataReader opening
			' it.
			Dim objReader As OdbcDataReader = ClassWeb.ListDataReader(strSQL, oConn)
			Assert.True(objReader.Read())
			Assert.Equal("A", objReader("DocumentTypeHeader"))
			Assert.True(objReader.Read())
			Assert.Equal("B", objReader("DocumentTypeHeader"))
			Assert.False(objReader.Read())
			' ADO.NET allows one open reader per connection, so this must close before
			' ListDataMember runs its query on oConn.
			objReader.Close()
			Dim dtbData As DataTable = ClassWeb.ListDataMember(strSQL, oConn)
			Assert.Equal(2, dtbData.Rows.Count)
			Assert.Equal("B", dtbData.Rows(1)("DocumentTypeHeader"))
		End Using
	End Sub

	<Fact> Public Sub InsertDataMemberKeepsOnlyCommittedRows()
		Using oConn As OdbcConnection = Connect()
			oConn.Open()
			Dim objTrans As OdbcTransaction = oConn.BeginTransaction()
			' The multi-row insert reports 2 affected rows, which InsertDataMember returns.
			Assert.Equal(2, ClassWeb.InsertDataMember("Insert Into DocumentType Values (91, 1, 0, 'A'), (92, 1, 0, 'B')", oConn, objTrans))
			objTrans.Commit()
			objTrans = oConn.BeginTransaction()
			ClassWeb.InsertDataMember("Insert Into DocumentType Values (93, 1, 0, 'C')", oConn, objTrans)
			' Row 93 is rolled back, so only 91 and 92 remain and the count is 2, showing the
			' insert ran inside the given transaction.
			objTrans.Rollback()
			Dim dtbData As DataTable = ClassWeb.ListDataMember("Select DocumentTypeID From DocumentType Where DocumentTypeID >= 90", oConn)
			Assert.Equal(2, dtbData.Rows.Count)
		End Using
	End Sub

	<Fact> Public Sub MBindListBoxFillsTheListAndClosesTheConnection()
		Execute("Insert Into DocumentType Values (91, 1, 0, 'Cash')")
		Dim pListBox As New ListBox
		Using oConn As OdbcConnection = Connect()
			oConn.Open()
			Call New ClassWeb().mBindListBox("Select DocumentTypeID, DocumentTypeHeader From DocumentType Where DocumentTypeID = 91", oConn, "DocumentTypeID", "DocumentTypeHeader", pListBox)
			Assert.Equal(1, pListBox.Items.Count)
			Assert.Equal("Cash", pListBox.Items(0).Text)
			Assert.Equal("91", pListBox.Items(0).Value)
			' After filling rows the method closes the connection; this is why the next call must
			' reopen it.
			Assert.Equal(ConnectionState.Closed, oConn.State)
			oConn.Open()
			Call New ClassWeb().mBindListBox("Select DocumentTypeID, DocumentTypeHeader From DocumentType Where DocumentTypeID = 99", oConn, "DocumentTypeID", "DocumentTypeHeader", pListBox)
			' With no rows for ID 99 the list is emptied and the connection stays open, unlike the
			' call above.
			Assert.Equal(0, pListBox.Items.Count)
			Assert.Equal(ConnectionState.Open, oConn.State)
		End Using
	End Sub

	<Fact> Public Sub GentCodeBuildsTheReceiptNumber()
		Execute("Insert Into DocumentType Values (91, 1, 0, 'INV'), (92, 1, 0, NULL)",
			"Insert Into OrderTransaction Values (901, 3, 91, 2026, 5, 42), (902, 3, 92, 2026, 12, 7)")
		Using oConn As OdbcConnection = Connect()
			' Transaction 901 on computer 3 points at document type 91, so its header INV leads,
			' then 05, 2026 and 000042.
			Assert.Equal("INV052026/000042", ClassWeb.GentCode("901", "3", oConn))
			' A NULL header contributes nothing, so the number starts with the month.
			Assert.Equal("122026/000007", ClassWeb.GentCode("902", "3", oConn))
		End Using
		' With an unknown driver, opening fails and the OdbcException reaches the caller.
		Assert.Throws(Of OdbcException)(Function() ClassWeb.GentCode("901", "3", New OdbcConnection("Driver={No Such Driver};")))
	End Sub
End Class
