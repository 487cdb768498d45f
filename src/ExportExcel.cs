/*
 * Builds an HTML page with Office namespaces that Excel can open, either straight from a DataSet
 * or step by step. Rows given to AddRow go into the top-level list, or into a pending table
 * between BeginTable and EndTable, and EndTable appends that table to the list. The instance
 * Export writes an optional title row, then each stored row or table in the order added, between
 * the shared head and rear markup.
 */
using System;
using System.Collections;
using System.Text;
using System.Data;
using System.Net;

namespace ExportExcel
{
	/// <summary>
	/// ExportExcel 的摘要说明。
	/// </summary>
	public class ExportExcel
	{
        #region Fields(3) 

        private ArrayList _list = new ArrayList();
		private bool bInTable;
		/// <summary>
		/// Largest cell count of any row passed to AddRow, used as the title's colspan; rows of 3
		/// and 5 cells give 5.
		/// </summary>
		private int _columns;
		#region 字段
		private const string sHead="<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.0 Transitional//EN\" >" +
			"<html xmlns:v=\"urn:schemas-microsoft-com:vml\"" +
			" xmlns:o=\"urn:schemas-microsoft-com:office:office\"" +
			" xmlns:x=\"urn:schemas-microsoft-com:office:excel\"" +
			" xmlns=\"http://www.w3.org/TR/REC-html40\">" +
			"<head><META http-equiv=\"content-type\" content=\"text/html;" +
			" charset=utf-8\"></head><BODY>" ;
		private const string sRear="</BODY></HTML>";
		private string _title;
		private InTableArrayList _tempTable;
		#endregion
		#endregion

		#region IArrayList 成员
        #region Methods(4) 
        /// <summary>
        /// 直接写html表格
        /// </summary>
        public static string Export(DataSet myDataSet, ArrayList Headers)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(sHead);

			sb.Append("<table><tr>");
			// Header cells form one row, and then every row of every DataTable follows inside that
			// same single table.
			foreach(string rowHeader in Headers)
			{
				sb.Append("<td>");
				sb.Append(WebUtility.HtmlEncode(rowHeader));
				sb.Append("</td>\n");
			}
			sb.Append("</tr>\n");

			foreach(DataTable myTable in myDataSet.Tables)
			{
				foreach(DataRow myRow in myTable.Rows)
				{
					sb.Append("<tr>");
					foreach(DataColumn tc in  myTable.Columns )
					{
						sb.Append("<td>");
						sb.Append( WebUtility.HtmlEncode(Convert.ToString(myRow[tc])));
						sb.Append("</td>\n");
					}
					sb.Append("</tr>\n");
				}
			}
			sb.Append("</table>");
			sb.Append(sRear);
			return sb.ToString();
		}

		public void BeginTable()
		{
			bInTable=true;
			_tempTable=new InTableArrayList();
		}
		public void EndTable()
		{
			bInTable=false;
			_list.Add(_tempTable);
		}

		public void AddRow(InRowArrayList list)
		{
			if(_columns<list.Count)
				_columns=list.Count;
			if(bInTable)
				_tempTable.AddRow(list);
			else
				_list.Add(list);
		}

		public void SetTitle(string title)
		{
			_title=title;
		}
		#endregion
		#endregion

		#region IExportHTML 成员

		public string Export()
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(sHead);
			if(_title!=null)
			{
				sb.Append("<table><tr>");
				sb.Append("<td colspan='");
				sb.Append( _columns.ToString());
				sb.Append("'>");
				sb.Append(WebUtility.HtmlEncode(_title));
				sb.Append("</td>\n");
				sb.Append("</tr></table>\n");
			}


			// Each item renders its own markup; a row added outside BeginTable and EndTable is
			// written as a bare tr in the body.
			foreach(IExportHTML obj in _list)
				sb.Append(obj.Export());
			sb.Append(sRear);

			return sb.ToString();
		}

		#endregion
	}
}
