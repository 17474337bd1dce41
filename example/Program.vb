' Usage: Example.exe "<ODBC connection string>" <transaction id> <computer id> <date from> <date to>
Module Program
	Sub Main(ByVal args() As String)
		Using oConn As New OdbcConnection(args(0))
			oConn.Open()
			Console.WriteLine(ClassWeb.GentCode(args(1), args(2), oConn))
		End Using
		Console.WriteLine(ClassWeb.SelectManyDate(args(3), args(4), " And SaleDate >= ", " And SaleDate <= "))
	End Sub
End Module
