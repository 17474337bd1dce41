' Stand-in for the POS maker's database helper POSMySQL.POSControl.CDBUtil: runs the SQL it is given over ODBC.
Namespace POSControl
	Public Class CDBUtil
		Public Function sqlRetrive(ByVal strSQL As String, ByVal objCnn As OdbcConnection) As OdbcDataReader
			If objCnn.State = ConnectionState.Closed Then
				objCnn.Open()
			End If
			Return New OdbcCommand(strSQL, objCnn).ExecuteReader()
		End Function
		Public Function List(ByVal strSQL As String, ByVal objCnn As OdbcConnection) As DataTable
			Dim dtbData As New DataTable
			Dim objAdapter As New OdbcDataAdapter(strSQL, objCnn)
			objAdapter.Fill(dtbData)
			Return dtbData
		End Function
		Public Function sqlExecute(ByVal strSQL As String, ByVal objCnn As OdbcConnection, ByVal objTrans As OdbcTransaction) As Integer
			Return New OdbcCommand(strSQL, objCnn, objTrans).ExecuteNonQuery()
		End Function
	End Class
End Namespace
