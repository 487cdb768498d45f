/*
 * Groups the rows collected between BeginTable and EndTable and renders them, in the order added,
 * inside one bordered table element.
 */
using System.Collections;
using System.Text;

namespace ExportExcel
{
	class InTableArrayList:IExportHTML
	{
		private ArrayList _list=new ArrayList();
		#region IArrayList 成员

		public int AddRow(InRowArrayList list)
		{
			return  _list.Add(list);
		}

		#endregion
		#region IExportHTML 成员

		public string Export()
		{
			StringBuilder sb = new StringBuilder();

			// A one-pixel border, rules on all cells and collapsed borders draw grid lines around
			// and between every cell.
			sb.Append("<table cellspacing=\"0\" rules=\"all\" border=\"1\" id=\"DataGrid1\" style=\"border-collapse:collapse;\">");
			foreach(IExportHTML obj in _list)
				sb.Append(obj.Export());
			sb.Append("</table>");
			return sb.ToString();
		}

		#endregion

		public int Count
		{get{return _list.Count;}}

	}
}
