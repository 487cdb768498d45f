namespace ExportExcel
{
	/// <summary>
	/// Implemented by cells, rows and tables so each container exports its children by one call.
	/// </summary>
	interface IExportHTML
	{
		/// <summary>
		/// 将对象转化为HTML代码
		/// </summary>
		string Export();
	}
	/// <summary>
	/// Cell样式
	/// </summary>
	public enum CellStyle
	{
		NONE,
	}
}
