' Stand-in for Microsoft Excel, a host program that these machines lack, and for its interop assembly,
' which no registry serves: only the members that the project calls, with ClosedXML doing the
' spreadsheet work. A workbook never saved is written to the working folder as <name>.xlsx when the
' application quits, as the only way here to reach the workbook that Excel would have shown.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")> _
    Public Class Application
        ''' <summary>
        ''' This value is only stored here. Unlike in Excel, setting it shows no window.
        ''' </summary>
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public ReadOnly Property ActiveSheet As Object
            Get
                ' This always gives the first sheet of the workbook added last, whatever Activate
                ' was called on, whereas Excel returns the sheet that is actually active.
                Return Workbooks.Items.Last().Worksheets(1)
            End Get
        End Property

        Public Sub Quit()
            For Each book In Workbooks.Items.Where(Function(b) Not b.Saved)
                book.SaveAs(book.Name)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Items As New List(Of Workbook)

        ''' <summary>A new workbook with one sheet.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' Template is ignored here, unlike in Excel, which bases the new workbook on it. Each
            ' workbook made here has exactly one sheet.
            Items.Add(New Workbook("Book" & (Items.Count + 1)))
            Return Items.Last()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _book As New XLWorkbook()
        Public ReadOnly Property Name As String
        Public ReadOnly Property Saved As Boolean
        Public ReadOnly Property Worksheets As Sheets

        Friend Sub New(ByVal name As String)
            Me.Name = name
            Worksheets = New Sheets(New Worksheet(Me, _book.AddWorksheet("Sheet1")))
        End Sub

        ''' <summary>Adds ".xlsx" to a file name that has no extension.</summary>
        Public Sub SaveAs(ByVal Filename As Object)
            _book.SaveAs(If(IO.Path.HasExtension(Filename), Filename, Filename & ".xlsx"))
            _Saved = True
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly _sheets As List(Of Worksheet)

        Friend Sub New(ByVal ParamArray sheets() As Worksheet)
            _sheets = sheets.ToList()
        End Sub

        ''' <summary>The sheet at a 1-based index.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' Index must convert to a number. Excel also accepts a sheet name, which here
                ' throws at CInt.
                Return _sheets(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly _book As Workbook
        Private ReadOnly _sheet As IXLWorksheet

        Friend Sub New(ByVal book As Workbook, ByVal sheet As IXLWorksheet)
            _book = book
            _sheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return _sheet.Name
            End Get
            Set(ByVal value As String)
                _sheet.Name = value
            End Set
        End Property

        Public Property Visible As XlSheetVisibility
            Get
                Return _sheet.Visibility
            End Get
            Set(ByVal value As XlSheetVisibility)
                _sheet.Visibility = value
            End Set
        End Property

        Public Sub Activate()
            _sheet.SetTabActive()
        End Sub

        Public Function Range(ByVal Cell1 As Object) As Range
            Return New Range(_sheet.Range(CStr(Cell1)))
        End Function

        ''' <summary>Every cell; Cells(row, column) takes the column as a number or a letter.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(_sheet.Range(1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber))
            End Get
        End Property

        Public Sub SaveAs(ByVal Filename As String)
            _book.SaveAs(Filename)
        End Sub
    End Class

    Public Class Range
        Private ReadOnly _range As IXLRange
        Private ReadOnly _style As IXLStyle

        Friend Sub New(ByVal range As IXLRange, Optional ByVal style As IXLStyle = Nothing)
            _range = range
            _style = If(style, range.Style)
        End Sub

        Default Public Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Object
            Get
                Dim cell = If(TypeOf ColumnIndex Is String, _range.Cell(RowIndex, CStr(ColumnIndex)), _range.Cell(RowIndex, CInt(ColumnIndex)))
                Return New Range(cell.AsRange())
            End Get
            Set(ByVal value As Object)
                Item(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        ''' <summary>A string starting with "=" is a formula; reading a formula's cell evaluates it.</summary>
        Public Property Value As Object
            Get
                ' Only the first cell is read, whereas Excel gives a two-dimensional array for a
                ' multi-cell range. A Boolean cell comes back here as text, not as a Boolean as in
                ' Excel.
                Dim cellValue = _range.FirstCell().Value
                Select Case cellValue.Type
                    Case XLDataType.Blank : Return Nothing
                    Case XLDataType.Number : Return cellValue.GetNumber()
                    Case XLDataType.DateTime : Return cellValue.GetDateTime()
                    Case Else : Return cellValue.ToString()
                End Select
            End Get
            Set(ByVal value As Object)
                For Each cell In _range.Cells()
                    If TypeOf value Is String AndAlso value.StartsWith("=") Then
                        cell.FormulaA1 = value
                    Else
                        cell.Value = XLCellValue.FromObject(value)
                    End If
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(_style.Font)
            End Get
        End Property

        Public Property HorizontalAlignment As XlHAlign
            Get
                Return _style.Alignment.Horizontal
            End Get
            Set(ByVal value As XlHAlign)
                _style.Alignment.Horizontal = value
            End Set
        End Property

        Public Property NumberFormat As String
            Get
                Return _style.NumberFormat.Format
            End Get
            Set(ByVal value As String)
                _style.NumberFormat.Format = value
            End Set
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Dim first = _range.RangeAddress.FirstAddress.ColumnNumber, last = _range.RangeAddress.LastAddress.ColumnNumber
                Return New Range(_range.Worksheet.Range(1, first, XLHelper.MaxRowNumber, last), _range.Worksheet.Columns(first, last).Style)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Fits the width of each column to the contents of this range's rows.</summary>
        Public Sub AutoFit()
            Dim address = _range.RangeAddress
            _range.Worksheet.Columns(address.FirstAddress.ColumnNumber, address.LastAddress.ColumnNumber).AdjustToContents(address.FirstAddress.RowNumber, address.LastAddress.RowNumber)
        End Sub

        Public Sub Merge()
            _range.Merge()
        End Sub

        Public Sub [Select]()
            _range.Select()
        End Sub

        ''' <summary>A list format: the range framed, its cells ruled.</summary>
        Public Sub AutoFormat(ByVal Format As XlRangeAutoFormat, Optional ByVal Number As Object = Nothing, Optional ByVal Font As Object = Nothing, Optional ByVal Alignment As Object = Nothing)
            ' Format and the optional arguments are ignored, so only the two borders are set.
            ' Excel applies the whole chosen built-in format.
            _range.Style.Border.OutsideBorder = XLBorderStyleValues.Medium
            _range.Style.Border.InsideBorder = XLBorderStyleValues.Hair
        End Sub
    End Class

    Public Class Font
        Private ReadOnly _font As IXLFont

        Friend Sub New(ByVal font As IXLFont)
            _font = font
        End Sub

        Public Property Bold As Boolean
            Get
                Return _font.Bold
            End Get
            Set(ByVal value As Boolean)
                _font.Bold = value
            End Set
        End Property

        Public Property Italic As Boolean
            Get
                Return _font.Italic
            End Get
            Set(ByVal value As Boolean)
                _font.Italic = value
            End Set
        End Property

        Public Property Size As Double
            Get
                Return _font.FontSize
            End Get
            Set(ByVal value As Double)
                _font.FontSize = value
            End Set
        End Property
    End Class

    Public Enum XlSheetVisibility
        xlSheetVisible = XLWorksheetVisibility.Visible
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = XLAlignmentHorizontalValues.Center
    End Enum

    Public Enum XlRangeAutoFormat
        xlRangeAutoFormatList3
    End Enum
End Namespace
