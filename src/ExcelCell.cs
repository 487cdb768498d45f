/*
 * Holds one cell's text and column span and renders it as an HTML table cell with the text
 * HTML-encoded.
 */
using System;
using System.Net;
namespace ExportExcel
{
	public class ExcelCell:IExportHTML
	{
		public string text;
		public int colspan;
		public CellStyle style;
		public ExcelCell()
		{
			text=String.Empty;
			colspan = 1;
			style = CellStyle.NONE;
		}
		public string Export()
		{
			return "<td colspan='"
			+ colspan.ToString() + "'>" + WebUtility.HtmlEncode(text) + "</td>";
		}
	}
}
