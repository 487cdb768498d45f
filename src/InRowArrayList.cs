/*
 * Collects ExcelCell objects for one row and renders them in the order added between tr tags;
 * Count gives the cell count that ExportExcel.AddRow uses to size the title span.
 */
using System.Collections;
using System.Text;

namespace ExportExcel
{
	public class InRowArrayList:IExportHTML
	{
		private ArrayList _list=new ArrayList();
		#region IArrayList 成员

		public int Add(ExcelCell value)
		{
			return _list.Add(value);
		}

		#endregion
		#region IExportHTML 成员

		public string Export()
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("<tr>");
			foreach(IExportHTML obj in _list)
				sb.Append(obj.Export());
			sb.Append("</tr>");
			return sb.ToString();
		}

		#endregion

		public int Count
		{get{return _list.Count;}}

	}
}
