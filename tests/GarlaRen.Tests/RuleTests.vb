''' <summary>The rules a colour row stands for, and which row a value gets.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Builds a detached row with the table's schema: NewRow does not add it to the table, so
    ''' lookups only see rows passed to t.Rows.Add. Category and PropertyName are fixed, one
    ''' operator column holds the rule text, and OperatorSort defaults to 1.
    ''' </summary>
    Private Shared Function Rule(table As DataTable, column As String, value As String, Optional sort As Integer = 1) As DataRow
        Dim row = table.NewRow()
        row("Category") = "Raum"
        row("PropertyName") = "P"
        row(column) = value
        row("OperatorSort") = sort
        Return row
    End Function

    <Fact>
    Public Sub CompareStringTriesEachOperatorColumn()
        Using host As New HostFixture()
            Dim t = host.ColorTable(), p = host.Plugin
            Assert.True(p.CompareString(Rule(t, "PropertyValue", "Büro"), "Büro"))
            Assert.False(p.CompareString(Rule(t, "PropertyValue", "Büro"), "Lager"))
            ' "C" passes a GT rule of "M" and "X" fails, so GT holds when the rule text is greater
            ' than the compared value; LT below mirrors this.
            Assert.True(p.CompareString(Rule(t, "PropertyValueGT", "M"), "C"))
            Assert.False(p.CompareString(Rule(t, "PropertyValueGT", "M"), "X"))
            Assert.True(p.CompareString(Rule(t, "PropertyValueLT", "M"), "X"))
            Assert.True(p.CompareString(Rule(t, "PropertyValueNEqu", "Büro"), "Lager"))
            Assert.False(p.CompareString(Rule(t, "PropertyValueNEqu", "Büro"), "Büro"))
            ' Like uses wildcard patterns: "B*" matches any value starting with B.
            Assert.True(p.CompareString(Rule(t, "PropertyValueLike", "B*"), "Besprechung"))
            Assert.False(p.CompareString(Rule(t, "PropertyValueLike", "B*"), "Lager"))
            ' The rule text "<empty>" under Like matches Nothing and not a real value such as "x".
            Assert.True(p.CompareString(Rule(t, "PropertyValueLike", "<empty>"), Nothing))
            Assert.False(p.CompareString(Rule(t, "PropertyValueLike", "<empty>"), "x"))
            ' With no operator column filled, the row matches nothing.
            Assert.False(p.CompareString(t.NewRow(), "x"))
        End Using
    End Sub

    <Fact>
    Public Sub CompareNumbersAndBooleansConvertTheRule()
        Using host As New HostFixture()
            Dim t = host.ColorTable(), p = host.Plugin
            Assert.True(p.CompareDouble(Rule(t, "PropertyValue", "80"), 80.0))
            Assert.True(p.CompareDouble(Rule(t, "PropertyValueGT", "90"), 80.0))
            Assert.False(p.CompareDouble(Rule(t, "PropertyValueLT", "90"), 80.0))
            Assert.True(p.CompareDouble(Rule(t, "PropertyValueNEqu", "90"), 80.0))
            ' Like on numbers matches against the number's text: "6*" accepts 64 and rejects 96,
            ' and "1?" accepts 12 through a one-character wildcard.
            Assert.True(p.CompareDouble(Rule(t, "PropertyValueLike", "64"), 64.0))
            Assert.True(p.CompareDouble(Rule(t, "PropertyValueLike", "6*"), 64.0))
            Assert.False(p.CompareDouble(Rule(t, "PropertyValueLike", "6*"), 96.0))
            Assert.True(p.CompareInteger(Rule(t, "PropertyValueLike", "1?"), 12))
            ' False matches "F*", so booleans are also compared as text under Like.
            Assert.True(p.CompareBoolean(Rule(t, "PropertyValueLike", "F*"), False))
            Assert.True(p.CompareInteger(Rule(t, "PropertyValue", "4"), 4))
            ' LT "2" accepts 6 because the rule value is less than the compared value.
            Assert.True(p.CompareInteger(Rule(t, "PropertyValueLT", "2"), 6))
            Assert.False(p.CompareInteger(Rule(t, "PropertyValueNEqu", "4"), 4))
            Assert.True(p.CompareBoolean(Rule(t, "PropertyValue", "True"), True))
            Assert.False(p.CompareBoolean(Rule(t, "PropertyValue", "True"), False))
            Assert.True(p.CompareBoolean(Rule(t, "PropertyValueNEqu", "True"), False))
            Assert.True(p.CompareBoolean(Rule(t, "PropertyValueLike", "False"), False))
        End Using
    End Sub

    <Fact>
    Public Sub TheFirstMatchingRowByOperatorSortWinsForTheValuesType()
        Using host As New HostFixture()
            Dim t = host.ColorTable()
            Dim broad = Rule(t, "PropertyValueLike", "*", 2)
            Dim exact = Rule(t, "PropertyValue", "80", 1)
            ' broad is added first but has OperatorSort 2, so the win of exact for a Double comes
            ' from the sort order and not from insertion order.
            t.Rows.Add(broad)
            t.Rows.Add(exact)
            ' Calls the private GetColorFromColorTable through reflection with category, property,
            ' the value as text and the type it should be read as.
            Dim pick = Function(value As String, type As Type) CType(HostFixture.Invoke(host.Plugin, "GetColorFromColorTable", "Raum", "P", value, type), DataRow)
            Assert.Same(exact, pick("80.0", GetType(Double)))
            ' Read as String, "80.0" fails the equality with "80", so the Like "*" row is picked.
            Assert.Same(broad, pick("80.0", GetType(String)))
            ' Text that cannot be read as the given type yields no row, even though "*" would
            ' match it as text.
            Assert.Null(pick("abc", GetType(Double)))
            Assert.Null(pick("", GetType(Integer)))
            Assert.Null(pick("80", GetType(Date)))
        End Using
    End Sub
End Class
