' Shared helpers for ODBC-backed web pages: they run SQL through one shared CDBUtil, turn dates
' into ODBC escape literals, build receipt numbers, date-range SQL fragments and IN-lists, and
' fill list boxes. GentCode looks up a transaction's document header, year, month and receipt ID,
' then hands them to GetReceiptHeader to format. SelectManyDate and FixSelectManyDate use
' FormatDate so their output can be appended to a WHERE clause by the caller.
Imports POSMySQL.POSControl
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Globalization
Imports System.Data.Odbc
Public Class ClassWeb
	''' <summary>
	''' One instance serves every call in the class, so all three data methods below share its
	''' state.
	''' </summary>
	Public Shared DBUtil As New CDBUtil
	Public Shared Function ListDataReader(ByVal objStrSQL As String, ByVal objCnn As OdbcConnection) As OdbcDataReader
		Return DBUtil.sqlRetrive(objStrSQL, objCnn)
	End Function
	Public Shared Function ListDataMember(ByVal objStrSQL As String, ByVal objCnn As OdbcConnection) As DataTable
		Return DBUtil.List(objStrSQL, objCnn)
	End Function
	Public Shared Function InsertDataMember(ByVal objStrSQL As String, ByVal objCnn As OdbcConnection, ByVal objTrans As OdbcTransaction) As Integer
		Return DBUtil.sqlExecute(objStrSQL, objCnn, objTrans)
	End Function
	Public Shared Function FormatDateTime(ByVal dt As Date) As String
		' The invariant culture keeps digits and separators fixed whatever the server culture, so
		' the ODBC driver always reads the same literal shape.
		Return "{ ts '" & dt.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "' }"
	End Function
	Public Shared Function FormatDate(ByVal dt As Date) As String
		Return "{ d '" & dt.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "' }"
	End Function
	Public Shared Function FormatDateShow(ByVal dt As Date) As String
		Return dt.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
	End Function
	Public Shared Function GentCode(ByVal pTransid As String, ByVal pComID As String, ByVal oConn As OdbcConnection) As String
		Dim strSQL As String
		Dim dtbData As DataTable
		Dim lngYear As Integer
		Dim intMonth As Integer
		' Backslashes and single quotes are doubled before each value is spliced into its quoted
		' literal.
		strSQL = "Select DISTINCT DocumentTypeHeader, TransactionID, ot.ComputerID, ReceiptYear, ReceiptMonth, ReceiptID " & _
   " From OrderTransaction ot, DocumentType dt " & _
   " Where dt.LangID = 1 and dt.computerid = 0 " & _
   " And ot.DocType = dt.DocumentTypeID And ot.TransactionID = '" & Replace(Replace(pTransid, "\", "\\"), "'", "''") & "'" & _
   " And ot.ComputerID = '" & Replace(Replace(pComID, "\", "\\"), "'", "''") & "'"
		Try
			dtbData = ListDataMember(strSQL, oConn)
		Catch oExcept As Exception
			Throw
		End Try
		' Only the first row is used; an empty result makes Rows(0) throw.
		lngYear = dtbData.Rows(0)("ReceiptYear")
		intMonth = dtbData.Rows(0)("ReceiptMonth")
		' A null header becomes "" in the table so GetReceiptHeader receives text rather than
		' DBNull.
		If IsDBNull(dtbData.Rows(0)("DocumentTypeHeader")) Then
			dtbData.Rows(0)("DocumentTypeHeader") = ""
		End If
		Return GetReceiptHeader(dtbData.Rows(0)("DocumentTypeHeader"), lngYear, intMonth, dtbData.Rows(0)("ReceiptID"))
	End Function
	''' <summary>
	''' Builds header, two-digit month, year as given, "/", number padded to six digits; e.g.
	''' "R", 3, 5, "42" gives "R053/000042".
	''' </summary>
	Public Shared Function GetReceiptHeader(ByVal strHeaderType As String, ByVal intYear As Integer, ByVal intMonth As Integer, ByVal strNumber As String) As String
		Dim strMonth As String
		Dim strReceipt As String
		' The integer converts implicitly to text; a one-digit month gets a leading zero, so 3
		' becomes "03" while 11 stays "11".
		strMonth = intMonth
		If Len(strMonth) = 1 Then
			strMonth = "0" & intMonth
		End If
		strReceipt = strNumber
		' Padding runs while the length is five or less, so "42" becomes "000042"; numbers of six
		' or more digits are left unchanged.
		Do While Len(strReceipt) <= 5
			strReceipt = "0" & strReceipt
		Loop
		strReceipt = strHeaderType & strMonth & intYear & "/" & strReceipt
		Return strReceipt
	End Function
	Public Function getAHrefPopUp(ByVal pText As String, ByVal ValuePage As String, ByVal pWidth As Integer, ByVal pHigh As Integer) As String
		' Builds an anchor whose click calls the page's MM_openBrWindow with the target page and
		' window size; pText is inserted as given.
		Return "<a href='#' onClick=MM_openBrWindow('" & ValuePage & "','','scrollbars=yes,resizable=yes,width=" & pWidth & ",height=" & pHigh & "')>" & pText & "</a> "
	End Function
	Public Sub getAHrefAlert(ByVal pText As String, ByRef obj As Object)
		' The markup is passed back through the ByRef argument rather than returned.
		obj = "<script>alert('" & pText & "')</script>"
	End Sub
	''' <summary>
	''' No dates gives "", one date gives its prefix plus a date literal, and two dates give both;
	''' an unparsable date or a start after the end gives "xxx" for the caller to test.
	''' </summary>
	Public Shared Function SelectManyDate(ByVal pTextBox1 As String, ByVal pTextBox2 As String, ByVal pString1 As String, ByVal pString2 As String)
		Dim Str As Object
		If pTextBox1 = "" And pTextBox2 = "" Then
			Str = ""
		ElseIf Not pTextBox1 = "" And pTextBox2 = "" Then
			If IsDate(pTextBox1) Then
				Str = pString1 & FormatDate(pTextBox1)
			Else
				Str = "xxx"
			End If
		ElseIf pTextBox1 = "" And Not pTextBox2 = "" Then
			If IsDate(pTextBox2) Then
				Str = pString2 & FormatDate(pTextBox2)
			Else
				Str = "xxx"
			End If
		ElseIf Not pTextBox1 = "" And Not pTextBox2 = "" Then
			If Not IsDate(pTextBox1) Then
				Str = "xxx"
			ElseIf Not IsDate(pTextBox2) Then
				Str = "xxx"
			Else
				' Equal dates pass; only a start strictly later than the end is refused.
				If CDate(pTextBox1) > CDate(pTextBox2) Then
					Str = "xxx"
				Else
					Str = pString1 & FormatDate(pTextBox1) & pString2 & FormatDate(pTextBox2)
				End If
			End If
		Else
		End If
		Return Str
	End Function
	''' <summary>
	''' Differs from SelectManyDate only in that two empty inputs give "xxx", so at least one date
	''' is required.
	''' </summary>
	Public Shared Function FixSelectManyDate(ByVal pTextBox1 As String, ByVal pTextBox2 As String, ByVal pString1 As String, ByVal pString2 As String)
		Dim Str As Object
		If pTextBox1 = "" And pTextBox2 = "" Then
			Str = "xxx"
		ElseIf Not pTextBox1 = "" And pTextBox2 = "" Then
			If IsDate(pTextBox1) Then
				Str = pString1 & FormatDate(pTextBox1)
			Else
				Str = "xxx"
			End If
		ElseIf pTextBox1 = "" And Not pTextBox2 = "" Then
			If IsDate(pTextBox2) Then
				Str = pString2 & FormatDate(pTextBox2)
			Else
				Str = "xxx"
			End If
		ElseIf Not pTextBox1 = "" And Not pTextBox2 = "" Then
			If Not IsDate(pTextBox1) Then
				Str = "xxx"
			ElseIf Not IsDate(pTextBox2) Then
				Str = "xxx"
			Else
				If CDate(pTextBox1) > CDate(pTextBox2) Then
					Str = "xxx"
				Else
					Str = pString1 & FormatDate(pTextBox1) & pString2 & FormatDate(pTextBox2)
				End If
			End If
		Else
		End If
		Return Str
	End Function
	Public Function mSelectListBox(ByVal pListBox As ListBox) As String
		Dim XItem As ListItem
		Dim Str As String
		' Str starts as Nothing and += treats it as empty; each selected value is quoted and
		' escaped as in GentCode.
		For Each XItem In pListBox.Items
			If XItem.Selected Then
				Str += "'" & Replace(Replace(XItem.Value, "\", "\\"), "'", "''") & "',"
			End If
		Next
		' Drops the trailing comma: 'a','b', becomes ('a','b'); nothing selected gives ().
		If Str <> "" Then Str = Left(Str, Str.Length - 1)
		Return "(" & Str & ")"
	End Function
	Public Sub mBindListBox(ByVal pStrSQL As String, ByVal oConn As OdbcConnection, ByVal pID As String, ByVal pName As String, ByVal pListBox As ListBox)
		Dim dtbData As DataTable
		dtbData = New DataTable
		dtbData = ListDataMember(pStrSQL, oConn)
		pListBox.Items.Clear()
		' An empty result leaves the list cleared and the connection open; otherwise the list
		' binds and the connection is closed, so callers must reopen it before reuse.
		If dtbData.Rows.Count = 0 Then
		Else
			pListBox.DataSource = dtbData
			pListBox.DataTextField = pName
			pListBox.DataValueField = pID
			pListBox.DataBind()
			oConn.Close()
		End If
	End Sub
End Class
