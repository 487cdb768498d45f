' Exports the order items held by OrderItemsBO1 to a new Excel worksheet through Office interop,
' grouping item rows by order and adding formula rows for per-order counts and sums plus a grand
' total row. The constructor fills the business object once, and the button click writes the
' title, headers, item rows and summary rows in that order. The Excel instance lives in a field
' shared with the closing handler, which quits it when the form closes.
Imports MicroFour.StrataFrame.Messaging
Imports MicroFour.StrataFrame.UI
Imports MicroFour.StrataFrame.UI.Windows
Imports MicroFour.StrataFrame.UI.Windows.Forms
Imports Microsoft.Office.Interop

Namespace ExportExcel
Public Class Form1
    Inherits MicroFour.StrataFrame.UI.Windows.Forms.StandardForm

    ''' <summary>
    ''' Created on the first export and reused by later ones until FormClosing quits it and sets it
    ''' back to Nothing.
    ''' </summary>
    Private mExcelApp As Excel.Application
    ''' <summary>
    ''' Both point to the workbook and sheet made by the latest export and are overwritten on each
    ''' click.
    ''' </summary>
    Private objBook As Excel.Workbook
    Private objSheet As Excel.Worksheet

    ''' <summary>
    ''' The data is loaded once here, so each export writes the rows loaded at construction.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        OrderItemsBO1.Fill100()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The install check comes first so no interop object is created on a machine without
        ' Excel.
        If Utils.isInstalled(Utils.MSApplications.EXCEL) = False Then
            InfoBox.ErrorBoxSettings.Sound = MessagingSounds.Warning
            InfoBox.ErrorBoxSettings.SpecialEffect = InfoBoxSpecialEffect.VertigoIN_VertigoOUT
            InfoBox.ErrorBoxSettings.Opacity = 80
            InfoBox.ErrorBoxSettings.Timeout = 3000
            InfoBox.ErrorBoxSettings.CardinalPosition = MessagingCardinalPosition.TopCenter

            InfoBox.ErrorBox("Microsoft Excel not found", "Microsoft Excel nis not installed in this computer, you need MS Excel to export the data.", Me)
        Else
            ' An empty business object stops the export before any workbook is added.
            If OrderItemsBO1.Count <= 0 Then

                InfoBox.WarningBoxSettings.Sound = MessagingSounds.Information
                InfoBox.WarningBoxSettings.Opacity = 80
                InfoBox.WarningBoxSettings.Timeout = 2000
                InfoBox.WarningBoxSettings.SpecialEffect = InfoBoxSpecialEffect.VertigoIN_VertigoOUT

                InfoBox.WarningBox("No data", "There is not information to generate the Excel sheet", Me)
            Else
                ' The instance is kept in a field so FormClosing can quit it; a second export adds a
                ' workbook to the same instance.
                If mExcelApp Is Nothing Then mExcelApp = New Excel.Application()
                ' Excel is shown before any cell is written, so the user watches the sheet being
                ' built.
                mExcelApp.Visible = True
                objBook = mExcelApp.Workbooks.Add
                ' Get a reference to the first sheet of the workbook.
                objSheet = CType(objBook.Worksheets(1), Excel.Worksheet)

                objSheet.Name = "Productos listing"

                objSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible

                ' Make Sheet active.
                objSheet.Activate()

                ' Title
                objSheet.Range("A1:F1").Merge()
                objSheet.Range("A1:F1").Value = "Product listing"
                objSheet.Range("A1:F1").Font.Bold = True
                objSheet.Range("A1:F1").Font.Size = 14
                objSheet.Range("A1:F1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                ' Subtitle
                objSheet.Range("A2:F2").Merge()
                objSheet.Range("A2:F2").Value = "Grouped by orders"
                objSheet.Range("A2:F2").Font.Italic = True
                objSheet.Range("A2:F2").Font.Size = 12
                objSheet.Range("A2:F2").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Dim tmpRange As Excel.Range

                ' Create the header for each column.
                ' order number
                tmpRange = objSheet.Range("A3")
                tmpRange.Value = "Order number"
                tmpRange.Font.Bold = True
                ' The "###" format shows whole numbers with no decimals, and Excel leaves a zero
                ' blank under it.
                tmpRange.EntireColumn.NumberFormat = "###"

                ' Product name
                tmpRange = objSheet.Range("B3")
                tmpRange.Value = "Product name"
                tmpRange.Font.Bold = True

                tmpRange = objSheet.Range("C3")
                tmpRange.Value = "Product price"
                tmpRange.Font.Bold = True
                tmpRange.EntireColumn.NumberFormat = "###,###,###.00"

                tmpRange = objSheet.Range("D3")
                tmpRange.Value = "Quantity"
                tmpRange.Font.Bold = True
                tmpRange.EntireColumn.NumberFormat = "###"

                tmpRange = objSheet.Range("E3")
                tmpRange.Value = "Subtotal"
                tmpRange.Font.Bold = True
                tmpRange.EntireColumn.NumberFormat = "###,###,###.00"

                tmpRange = objSheet.Range("F3")
                tmpRange.Value = "Fecha inicio"
                tmpRange.Font.Bold = True

                ' Row 4 stays blank and items start at row 5; lir starts at 3 because each group
                ' range begins at lir + 2.
                Dim i As Integer = 5 ' to start filling after the header
                ' last item rows
                Dim lir As Integer = 3

                ' current order
                Dim co As String = ""

                Dim ocount As Integer = 0
                Dim osubtotal As Double = 0.0
                Dim ototal As Integer = 0

                ' Sorting by order key keeps each order's items together, and the grouping loop
                ' depends on that, since it writes a summary each time the key changes.
                OrderItemsBO1.Sort = "orit_or_pk, orit_Created"

                If OrderItemsBO1.MoveFirst Then
                    Do
                        ' put a separator
                        If co.Length > 0 AndAlso co <> OrderItemsBO1.orit_or_pk.ToString Then

                            ' This runs only when the key differs from the previous row's key; co
                            ' is empty on the first row, so no summary is written there. Example:
                            ' items in rows 5 to 7 give i = 8, formulas over D5:D7 and E5:E7, then
                            ' lir = 8 and i = 10, leaving row 9 blank before the next order.
                            objSheet.Cells(i, "A") = "Order: " + co
                            objSheet.Cells(i, "B") = "=Count(D" + (lir + 2).ToString + ":D" + (i - 1).ToString + ")"
                            objSheet.Cells(i, "C") = "Subtotal:"
                            objSheet.Cells(i, "D") = "=Sum(D" + (lir + 2).ToString + ":D" + (i - 1).ToString + ")"
                            objSheet.Cells(i, "E") = "=Sum(E" + (lir + 2).ToString + ":E" + (i - 1).ToString + ")"

                            objSheet.Range("A" + i.ToString + ":F" + i.ToString).Font.Bold = True
                            ocount += 1
                            ' The computed values are read back from the summary cells so the
                            ' grand total row can later subtract them.
                            osubtotal += objSheet.Cells(i, "E").value
                            ototal += objSheet.Cells(i, "D").value

                            lir = i
                            i = i + 2
                        End If

                        co = OrderItemsBO1.orit_or_pk.ToString

                        objSheet.Cells(i, "A") = OrderItemsBO1.orit_or_pk.ToString
                        objSheet.Cells(i, "B") = OrderItemsBO1.ProductName
                        objSheet.Cells(i, "C") = OrderItemsBO1.ProductPrice
                        objSheet.Cells(i, "D") = OrderItemsBO1.orit_Quantity
                        objSheet.Cells(i, "E") = OrderItemsBO1.Subtotal

                        ' #1/1/1800# marks a missing date, and that cell is written as an empty
                        ' string.
                        If OrderItemsBO1.orit_Created = #1/1/1800# Then
                            objSheet.Cells(i, "F") = ""
                        Else
                            objSheet.Cells(i, "F") = OrderItemsBO1.orit_Created
                        End If


                        i = i + 1

                    Loop While OrderItemsBO1.MoveNext
                    ' put a separator
                    objSheet.Cells(i, "A") = "Order: " + co

                    ' The loop writes a summary only when the key changes, so the last order's
                    ' summary is written here after the loop ends.
                    objSheet.Cells(i, "B") = "=Count(D" + (lir + 2).ToString + ":D" + (i - 1).ToString + ")"
                    objSheet.Cells(i, "C") = "Subtotal:"
                    objSheet.Cells(i, "D") = "=Sum(D" + (lir + 2).ToString + ":D" + (i - 1).ToString + ")"
                    objSheet.Cells(i, "E") = "=Sum(E" + (lir + 2).ToString + ":E" + (i - 1).ToString + ")"

                    objSheet.Range("A" + i.ToString + ":F" + i.ToString).Font.Bold = True
                    ocount += 1
                    osubtotal += objSheet.Cells(i, "E").value
                    ototal += objSheet.Cells(i, "D").value

                    i = i + 1

                    objSheet.Cells(i, "A") = "Total "
                    ' D3:D(i-1) also covers the summary rows, so their values are subtracted.
                    ' Example: orders of 3 and 2 items give COUNT 7 (5 items plus 2 summary sums),
                    ' and 7 - 2 = 5. The text header in D3 is ignored by COUNT and SUM.
                    objSheet.Cells(i, "B") = "=Count(D3:D" + (i - 1).ToString + ")" + "-" & ocount
                    objSheet.Cells(i, "C") = "Totals:"
                    objSheet.Cells(i, "D") = "=Sum(D3:D" + (i - 1).ToString + ")" + "-" & ototal
                    ' The invariant culture keeps a "." decimal separator in the formula text
                    ' whatever the machine's locale.
                    objSheet.Cells(i, "E") = "=Sum(E3:E" + (i - 1).ToString + ")" + "-" & osubtotal.ToString(Globalization.CultureInfo.InvariantCulture)

                    Dim oRng As Excel.Range
                    oRng = objSheet.Range("A" + i.ToString + ":F" + i.ToString)
                    oRng.Select()

                    oRng.Font.Bold = True
                    oRng.Font.Italic = True

                    ' Autofit and the list autoformat cover everything from the title through the
                    ' total row.
                    oRng = objSheet.Range("A1:F" + i.ToString)
                    oRng.Select()
                    oRng.Columns.AutoFit()
                    oRng.AutoFormat(Excel.XlRangeAutoFormat.xlRangeAutoFormatList3, , , False)
                End If
            End If
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Quits Excel only if an export created it; the fields are cleared first, and a collection
        ' is forced so the interop references can be collected.
        If mExcelApp Is Nothing = False Then
            objBook = Nothing
            objSheet = Nothing
            mExcelApp.Quit()
            mExcelApp = Nothing
            GC.Collect()
        End If
    End Sub
End Class
End Namespace
