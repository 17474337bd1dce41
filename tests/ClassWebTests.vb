''' <summary>
''' Checks the ClassWeb and ClassUtil helpers that need no database: date literals, receipt numbers,
''' link and alert markup, SQL date filters, list box quoting, and number and mail checks. Both date
''' filter methods go through CheckDateFilter, which takes each method as a lambda, so one set of
''' five cases covers both. The two methods then differ only on an empty range. Each fact builds its
''' own controls, so no state passes between facts.
''' </summary>
Public Class ClassWebTests
	''' <summary>
	''' The filter methods put these prefixes in front of each ODBC date literal, so a filter with
	''' both bounds reads From &amp; literal &amp; Upto &amp; literal.
	''' </summary>
	Const From As String = " And SaleDate >= ", Upto As String = " And SaleDate <= "

	<Fact> Public Sub FormatsDatesForSqlAndDisplay()
		Dim dt As New Date(2026, 3, 7, 14, 5, 9)
		Assert.Equal("{ ts '2026-03-07 14:05:09' }", ClassWeb.FormatDateTime(dt))
		Assert.Equal("{ d '2026-03-07' }", ClassWeb.FormatDate(dt))
		Assert.Equal("2026-03-07", ClassWeb.FormatDateShow(dt))
	End Sub

	''' <summary>
	''' Month 5 becomes 05 and 42 becomes 000042, giving prefix, MMyyyy, a slash and six digits;
	''' 123456 already has six digits and stays as it is.
	''' </summary>
	<Fact> Public Sub GetReceiptHeaderPadsMonthToTwoAndNumberToSixDigits()
		Assert.Equal("R052026/000042", ClassWeb.GetReceiptHeader("R", 2026, 5, "42"))
		Assert.Equal("R112026/123456", ClassWeb.GetReceiptHeader("R", 2026, 11, "123456"))
	End Sub

	<Fact> Public Sub GetAHrefPopUpOpensThePageInAWindow()
		Assert.Equal("<a href='#' onClick=MM_openBrWindow('Bill.aspx?id=7','','scrollbars=yes,resizable=yes,width=400,height=300')>Bill</a> ",
			New ClassWeb().getAHrefPopUp("Bill", "Bill.aspx?id=7", 400, 300))
	End Sub

	<Fact> Public Sub GetAHrefAlertHandsTheScriptBack()
		Dim aLabel As New Label
		' The script comes back through the second argument, not a return value; VB copies a ByRef
		' argument back into the Text property after the call.
		Call New ClassWeb().getAHrefAlert("Saved", aLabel.Text)
		Assert.Equal("<script>alert('Saved')</script>", aLabel.Text)
	End Sub

	''' <summary>
	''' Taking the method as a Func lets both filters share these cases: a single bound gives only
	''' its own clause, equal dates give both, and an impossible date or a from date after the to
	''' date gives "xxx".
	''' </summary>
	Private Sub CheckDateFilter(ByVal filter As Func(Of String, String, Object))
		Assert.Equal(From & "{ d '2026-01-05' }", filter("2026-01-05", ""))
		Assert.Equal(Upto & "{ d '2026-01-09' }", filter("", "2026-01-09"))
		Assert.Equal(From & "{ d '2026-01-05' }" & Upto & "{ d '2026-01-05' }", filter("2026-01-05", "2026-01-05"))
		Assert.Equal("xxx", filter("2026-01-05", "2026-13-45"))
		Assert.Equal("xxx", filter("2026-01-09", "2026-01-05"))
	End Sub

	<Fact> Public Sub SelectManyDateAllowsNoDate()
		CheckDateFilter(Function(a, b) ClassWeb.SelectManyDate(a, b, From, Upto))
		' With both dates empty, SelectManyDate gives no filter at all, whereas FixSelectManyDate
		' gives "xxx".
		Assert.Equal("", ClassWeb.SelectManyDate("", "", From, Upto))
	End Sub

	<Fact> Public Sub FixSelectManyDateRequiresADate()
		CheckDateFilter(Function(a, b) ClassWeb.FixSelectManyDate(a, b, From, Upto))
		Assert.Equal("xxx", ClassWeb.FixSelectManyDate("", "", From, Upto))
	End Sub

	<Fact> Public Sub MSelectListBoxQuotesOnlySelectedValues()
		Dim pListBox As New ListBox
		pListBox.Items.Add(New ListItem("A", "a"))
		pListBox.Items.Add(New ListItem("B", "b'x"))
		pListBox.Items.Add(New ListItem("C", "c\"))
		' With nothing selected the result is only the brackets; after selecting, unselected "a"
		' is left out, quotes are doubled and backslashes doubled inside single quotes.
		Assert.Equal("()", New ClassWeb().mSelectListBox(pListBox))
		pListBox.Items(1).Selected = True
		pListBox.Items(2).Selected = True
		Assert.Equal("('b''x','c\\')", New ClassWeb().mSelectListBox(pListBox))
	End Sub

	<Fact> Public Sub ChecksNumbersAndMail()
		Assert.True(ClassUtil.chkNumber("12.5"))
		Assert.False(ClassUtil.chkNumber("12a"))
		Assert.True(ClassUtil.chkMail("ana.b@shop.com"))
		Assert.False(ClassUtil.chkMail("ana.b.shop.com"))
		' A space before the address makes it fail, while mixed case and a two-part domain pass.
		Assert.False(ClassUtil.chkMail("to ana.b@shop.com"))
		Assert.True(ClassUtil.chkMail("Ana.B@Shop.co.th"))
	End Sub
End Class
