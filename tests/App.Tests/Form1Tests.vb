Imports System.Configuration
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports ExportExcel
Imports MicroFour.StrataFrame.Business
Imports Xunit

' Runs Form1 against the SQL Server stand-in loaded with src/Schema.sql and src/SampleData.sql.
Public Class Form1Tests

    ''' <summary>Form1 as the program's start builds it, shown.</summary>
    Private Shared Function StartForm() As Form1
        ' This calls the application's protected OnCreateMainForm through reflection, which sets
        ' MainForm as a normal start would. Run is never called, so there is no message loop and
        ' the test drives the form itself.
        Dim app As New Global.My.MyApplication()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(Global.My.MyApplication).GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim form As Form1 = GetType(Global.My.MyApplication).GetProperty("MainForm", flags).GetValue(app)
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' This returns the text of every subitem, the first column included, so its indices match the
    ''' list's columns.
    ''' </summary>
    Private Shared Function Texts(ByVal item As ListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    <Fact>
    Public Sub Start_lists_newest_items_with_product_names_prices_and_subtotals()
        Using form = StartForm()
            Dim items = form.ListView1.Items
            ' Tags 6 down to 1 show that the list is ordered newest item first. items(2), the
            ' third row, carries tag 4.
            Assert.Equal(6, items.Count)
            Assert.Equal({6, 5, 4, 3, 2, 1}, items.Cast(Of ListViewItem)().Select(Function(i) CInt(i.Tag)))
            Assert.Equal({"1003", "Coffee beans 1 kg", String.Format("{0:c}", 12.5D), "10", String.Format("{0:c}", 125D), String.Format("{0:d}", #3/5/2024#)}, Texts(items(2)))
        End Using
    End Sub

    <Fact>
    Public Sub Export_then_close_leaves_workbook_grouped_by_order_with_totals()
        ' This removes any workbook left by an earlier run, so the checks below see only the one
        ' this test writes.
        IO.File.Delete("Book1.xlsx")
        Using form = StartForm()
            ' A decimal-comma locale must not change the formulas.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            form.Button1.PerformClick()
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
            Assert.False(IO.File.Exists("Book1.xlsx"))
            form.Close()
        End Using
        Using book As New XLWorkbook("Book1.xlsx")
            Dim sheet = book.Worksheet("Productos listing")
            ' Each row is read as the text of its first five columns, A to E, so the date in
            ' column F is checked separately.
            Dim row = Function(r As Integer) Enumerable.Range(1, 5).Select(Function(c) sheet.Cell(r, c).Value.ToString()).ToArray()
            Assert.Equal("Product listing", sheet.Cell("A1").GetString())
            Assert.True(sheet.Cell("A1").IsMerged())
            Assert.Equal({"Order number", "Product name", "Product price", "Quantity", "Subtotal"}, row(3))
            ' Items sorted by order, then date; a summary after each order, a blank row between orders.
            Assert.Equal({"1001", "Coffee beans 1 kg", "12.5", "2", "25"}, row(5))
            Assert.Equal(#3/3/2024 8:00:00 AM#, sheet.Cell("F7").GetDateTime())
            ' Order 1001 has three items: quantity 2 plus 2 more makes 4, and subtotal 25 plus
            ' 7.25 from the other two makes 32.25.
            Assert.Equal({"Order: 1001", "3", "Subtotal:", "4", "32.25"}, row(8))
            Assert.True(sheet.Row(9).IsEmpty())
            Assert.Equal({"Order: 1002", "1", "Subtotal:", "4", "12"}, row(11))
            Assert.Equal({"1003", "Espresso cup", "3", "6", "18"}, row(14))
            ' Order 1003 fills rows 13 and 14. Quantities 10 and 6 make 16, and subtotals 125 and
            ' 18 make 143, matching item 1003 in the start test.
            Assert.Equal({"Order: 1003", "2", "Subtotal:", "16", "143"}, row(15))
            Assert.True(sheet.Cell("A15").Style.Font.Bold)
            ' The grand totals add the three order summaries: 3+1+2 = 6 items, 4+4+16 = 24 units,
            ' and 32.25+12+143 = 187.25.
            Assert.Equal({"Total ", "6", "Totals:", "24", "187.25"}, row(16))
        End Using
    End Sub

    <Fact>
    Public Sub Export_with_no_items_warns_and_starts_no_excel()
        IO.File.Delete("Book1.xlsx")
        ' DataSources is Shared, so this points every later fill in the process at the empty
        ' database, and nothing here sets it back.
        BusinessLayer.DataSources("StrataFrameSample") = ConfigurationManager.ConnectionStrings("EmptyDatabase").ConnectionString
        Using form As New Form1()
            form.Show()
            form.Button1.PerformClick()
            Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text = "No data")
            form.Close()
        End Using
        Assert.False(IO.File.Exists("Book1.xlsx"))
    End Sub
End Class
