/*
 * Checks the HTML that ExportExcel builds for Excel. The static Export writes the given header
 * list as the first row and then the rows of every table in the DataSet, HTML-encoding text and
 * leaving DBNull cells empty. The builder puts a title whose colspan matches the widest row ahead
 * of the bordered table rows.
 */
using System;
using System.Collections;
using System.Data;
using ExportExcel;
using Xunit;

public class ExportExcelTests
{
    [Fact]
    public void Export_writes_one_header_row_then_the_encoded_rows_of_every_table()
    {
        var data = new DataSet();
        var items = data.Tables.Add();
        items.Columns.Add("Name");
        items.Columns.Add("Note");
        // The ampersand is expected as &amp; and the DBNull as an empty cell.
        items.Rows.Add("Tea & herbs", DBNull.Value);
        var codes = data.Tables.Add();
        codes.Columns.Add("Code");
        codes.Rows.Add("<b>");

        // There are two headers, but the second table's single column still yields a one-cell row.
        var html = ExportExcel.ExportExcel.Export(data, new ArrayList { "Name", "A<B" });

        Assert.StartsWith("<!DOCTYPE HTML", html);
        Assert.EndsWith("<BODY><table><tr><td>Name</td>\n<td>A&lt;B</td>\n</tr>\n"
            + "<tr><td>Tea &amp; herbs</td>\n<td></td>\n</tr>\n"
            + "<tr><td>&lt;b&gt;</td>\n</tr>\n</table></BODY></HTML>", html);
    }

    [Fact]
    public void Builder_spans_the_title_over_the_widest_row_and_borders_the_table()
    {
        var sheet = new ExportExcel.ExportExcel();
        sheet.SetTitle("Sales & returns");
        sheet.AddRow(Row("Q1"));
        // Q1 is added before BeginTable, so it sits outside the bordered table. The title's
        // colspan of 3 still counts the three-cell row added later.
        sheet.BeginTable();
        sheet.AddRow(Row("Item", "Qty", "Price"));
        sheet.AddRow(Row("<Tea>", "2", "4.25"));
        sheet.EndTable();

        Assert.EndsWith("<BODY><table><tr><td colspan='3'>Sales &amp; returns</td>\n</tr></table>\n"
            + "<tr><td colspan='1'>Q1</td></tr>"
            + "<table cellspacing=\"0\" rules=\"all\" border=\"1\" id=\"DataGrid1\" style=\"border-collapse:collapse;\">"
            + "<tr><td colspan='1'>Item</td><td colspan='1'>Qty</td><td colspan='1'>Price</td></tr>"
            + "<tr><td colspan='1'>&lt;Tea&gt;</td><td colspan='1'>2</td><td colspan='1'>4.25</td></tr>"
            + "</table></BODY></HTML>", sheet.Export());
    }

    static InRowArrayList Row(params string[] texts)
    {
        var row = new InRowArrayList();
        foreach (var text in texts)
            row.Add(new ExcelCell { text = text });
        return row;
    }
}
