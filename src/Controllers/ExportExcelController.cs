/*
 * Exports every row of the Sale table to a spreadsheet in two ways. Index_Post builds an HTML
 * table from the data set and streams it to the browser as an .xls download. Interop starts Excel
 * through COM, fills a worksheet cell by cell and saves the workbook on the server's disk. Both
 * actions get their data from GetRecordsFromDatabase and read only its first table. Interop and
 * Reset end by redirecting to Index, which only renders the view.
 */
using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Web;
using System.Web.Mvc;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExportExcel.Controllers
{
    public class ExportExcelController : Controller
    {
        #region  Action Methods
        public ActionResult Index()
        {
            return View();
        }
        [HttpPost]
        [ActionName("Index")]
        public ActionResult Index_Post()
        {
            // The query returns one result set, so Tables[0] holds all Sale rows and columns.
            DataSet RecordSet = GetRecordsFromDatabase();
            StringBuilder strData = new StringBuilder();
            // An HTML table sent as an .xls file; the spreadsheet application opens it, and cell
            // values are HTML-encoded.
            strData.Append("<table>");
            // Column names become the header row, in the same column order that each data row uses
            // below.
            string[] fields = RecordSet.Tables[0].Columns.Cast<DataColumn>()
                                   .Select(x => x.ColumnName).ToArray();
            strData.Append("<tr>");
            foreach (string field in fields)
                strData.Append("<td>" + HttpUtility.HtmlEncode(field) + "</td>");
            strData.Append("</tr>");
            foreach (DataRow row in RecordSet.Tables[0].Rows)
            {
                strData.Append("<tr>");
                foreach (DataColumn col in RecordSet.Tables[0].Columns)
                {
                    strData.Append("<td>" + HttpUtility.HtmlEncode(row[col]) + "</td>");
                }
                strData.Append("</tr>");
            }
            strData.Append("</table>");
            // Clearing both content and headers drops anything already buffered, so only the table
            // and the attachment headers reach the client.
            Response.Clear();
            Response.ClearContent();
            Response.ClearHeaders();
            Response.Charset = "";
            Response.Buffer = true;
            Response.ContentType = "application/vnd.ms-excel";
            // The attachment disposition makes the browser offer UserReport.xls as a download
            // instead of showing the HTML.
            Response.AddHeader("content-disposition", "attachment;filename=UserReport.xls");
            Response.Write(strData.ToString());
            Response.Flush();
            Response.Close();
            return View();
        }

        [HttpPost]
        public ActionResult Interop()
        {
            DataSet RecordSet = GetRecordsFromDatabase();
            // Looks up the COM type registered under this CLSID and creates an instance, which is
            // then cast to Excel.Application.
            Type excelType = Marshal.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046"));  
            Excel.Application excelApp2 = (Excel.Application)Activator.CreateInstance(excelType);  
            excelApp2.Visible = true;
            excelApp2.Workbooks.Add(Type.Missing);

            //Use the active worksheet of the new workbook  
            Excel.Worksheet sheet = (Excel.Worksheet)excelApp2.ActiveSheet;
            sheet.Name = "Sale";

            //fetch column name from dataset  
            string[] col = RecordSet.Tables[0].Columns.Cast<DataColumn>()
                          .Select(x => x.ColumnName).ToArray();
            int i = 0;
            //Write Columns  
            foreach (string j in col)
            {
                // Excel cells are 1-based, and the pre-increment puts the first column name in
                // column 1, the second in column 2, and so on.
                sheet.Cells[1, ++i] = j;

            }

            //write Row data
            for (int j = 0; j < RecordSet.Tables[0].Rows.Count; j++)
            {
                for (int k = 0; k < RecordSet.Tables[0].Columns.Count; k++)
                {
                    // Row 1 holds the headers, so data row j goes to sheet row j + 2 and column k
                    // goes to column k + 1; the first data row, j = 0, lands in row 2.
                    sheet.Cells[j + 2, k + 1] = Convert.ToString(RecordSet.Tables[0].Rows[j][k]);
                }
            }

            // The sheet name is used as the file name, so the workbook is saved as "Sale" at the
            // root of drive e:.
            sheet.SaveAs(@"e:\" + sheet.Name);
            excelApp2.Quit();
            // Releasing the COM references after Quit lets the runtime drop its hold on the Excel
            // objects.
            Marshal.ReleaseComObject(sheet);
            Marshal.ReleaseComObject(excelApp2);
          
            return RedirectToAction("Index");
        }
        #endregion

        #region Methods  
        private DataSet GetRecordsFromDatabase()
        {
            DataSet ds = new DataSet();
            SqlConnection conn = new SqlConnection();
            conn.ConnectionString = ConfigurationManager.ConnectionStrings["CS"].ConnectionString;
            SqlCommand cmd = new SqlCommand();
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = "Select * FROM Sale";
            cmd.Connection = conn;
            SqlDataAdapter da = new SqlDataAdapter();
            da.SelectCommand = cmd;
            // Fill opens the closed connection, runs the query into a new table in ds, and closes
            // the connection again.
            da.Fill(ds);
            return ds;
        }

        [HttpPost]
        public ActionResult Reset()
        {
            return RedirectToAction("Index");
        }
        #endregion
    }
}
