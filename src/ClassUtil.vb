Imports System.Text
Imports System.Text.RegularExpressions
Public Class ClassUtil
	Public Shared Function chkNumber(ByVal chkStr As String) As Boolean
		If IsNumeric(chkStr) Then
			chkNumber = True
			Return chkNumber
		Else
			' Non-numeric input falls through here, so the result is the function's default
			' False.
			Return chkNumber
		End If
	End Function
	Public Shared Function chkMail(ByVal chkStr As String) As Boolean
		Dim pattr As System.Text.RegularExpressions.Regex
		Dim chk As System.Text.RegularExpressions.Match
		' The whole text must be one address, in either case; the domain may hold several labels.
		pattr = New Regex("^[a-z|_|.|0-9|]+@[a-z|.|0-9]+\.[a-z][a-z]+$", RegexOptions.IgnoreCase)
		chk = pattr.Match(chkStr)
		If chk.Success Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
