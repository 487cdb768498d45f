Imports MicroFour.StrataFrame.UI

Namespace ExportExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits MicroFour.StrataFrame.UI.Windows.Forms.StandardForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListPopulationSettings1 As MicroFour.StrataFrame.UI.ListViewPopulationSettings = New MicroFour.StrataFrame.UI.ListViewPopulationSettings()
        Dim ListViewPopulationColumn1 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Dim ListViewPopulationColumn2 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Dim ListViewPopulationColumn3 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Dim ListViewPopulationColumn4 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Dim ListViewPopulationColumn5 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Dim ListViewPopulationColumn6 As MicroFour.StrataFrame.UI.ListViewPopulationColumn = New MicroFour.StrataFrame.UI.ListViewPopulationColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New MicroFour.StrataFrame.UI.Windows.Forms.Button()
        Me.ListView1 = New MicroFour.StrataFrame.UI.Windows.Forms.ListView()
        Me.colOrderNumber = New System.Windows.Forms.ColumnHeader()
        Me.colProduct = New System.Windows.Forms.ColumnHeader()
        Me.colProductPrice = New System.Windows.Forms.ColumnHeader()
        Me.colQuantity = New System.Windows.Forms.ColumnHeader()
        Me.colSubtotal = New System.Windows.Forms.ColumnHeader()
        Me.colOrderDate = New System.Windows.Forms.ColumnHeader()
        Me.OrderItemsBO1 = New ExportExcel.OrderItemsBO(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 409)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 43)
        Me.Panel1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(751, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.ParentContainer = Me
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Export"
        '
        'ListView1
        '
        Me.ListView1.CausesValidation = False
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colOrderNumber, Me.colProduct, Me.colProductPrice, Me.colQuantity, Me.colSubtotal, Me.colOrderDate})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ParentContainer = Me
        ListPopulationSettings1.BusinessObjectType = "ExportExcel.OrderItemsBO"
        ListPopulationSettings1.DisplayFieldNames.AddRange(New String() {"orit_or_pk", "ProductName", "ProductPrice", "orit_Quantity", "Subtotal", "orit_Created"})
        ListPopulationSettings1.DropDownFormatString = ""
        ListViewPopulationColumn1.FormatString = "{0}"
        ListViewPopulationColumn1.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListViewPopulationColumn2.FormatString = "{1}"
        ListViewPopulationColumn2.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListViewPopulationColumn3.FormatString = "{2:c}"
        ListViewPopulationColumn3.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListViewPopulationColumn4.FormatString = "{3}"
        ListViewPopulationColumn4.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListViewPopulationColumn5.FormatString = "{4:c}"
        ListViewPopulationColumn5.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListViewPopulationColumn6.FormatString = "{5:d}"
        ListViewPopulationColumn6.PopulationType = MicroFour.StrataFrame.UI.ListViewColumnPopulationType.PopulateFieldName
        ListPopulationSettings1.FormatColumns.AddRange(New MicroFour.StrataFrame.UI.ListViewPopulationColumn() {ListViewPopulationColumn1, ListViewPopulationColumn2, ListViewPopulationColumn3, ListViewPopulationColumn4, ListViewPopulationColumn5, ListViewPopulationColumn6})
        ListPopulationSettings1.FormatString = "{0}"
        ListPopulationSettings1.MethodToExecute = "Fill100;"
        ListPopulationSettings1.ValueMember = "orit_pk"
        Me.ListView1.PopulationDataSourceSettings = ListPopulationSettings1
        Me.ListView1.Size = New System.Drawing.Size(838, 409)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'colOrderNumber
        '
        Me.colOrderNumber.Text = "Order number"
        Me.colOrderNumber.Width = 90
        '
        'colProduct
        '
        Me.colProduct.Text = "Product"
        Me.colProduct.Width = 320
        '
        'colProductPrice
        '
        Me.colProductPrice.Text = "Price"
        Me.colProductPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colProductPrice.Width = 120
        '
        'colQuantity
        '
        Me.colQuantity.Text = "Quantity"
        Me.colQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'colSubtotal
        '
        Me.colSubtotal.Text = "Subtotal"
        Me.colSubtotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colSubtotal.Width = 120
        '
        'colOrderDate
        '
        Me.colOrderDate.Text = "Order date"
        Me.colOrderDate.Width = 90
        '
        'OrderItemsBO1
        '
        Me.OrderItemsBO1.ParentContainer = Me
        Me.OrderItemsBO1.SynchronizingObject = Me
        '
        'Form1
        '
        Me.AutoDeleteMessage = "¿Está seguro que desea eliminar el registro actual?"
        Me.AutoDeleteTitle = "¿Eliminar el registro?"
        Me.AutoSaveChangesMessage = "¿Desea guardar los cambios?"
        Me.AutoSaveChangesTitle = "¿Guardar los cambios?"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BrokenRulesAlertText = "Hay {0} reglas rotas que necesitan ser corregidas."
        Me.BrokenRulesAlertTextAdditionalRows = "Hay {0} reglas rotas que necesitan ser corregidas en el registro actual, y hay {1}" & _
            " reglas rotas en los registros adicionales."
        Me.BrokenRulesAlertTitle = "Existen reglas rotas"
        Me.ClientSize = New System.Drawing.Size(838, 452)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Panel1)
        Me.ErrorProviderRequiredFieldDesc = "Este campo requiere una entrada."
        Me.Name = "Form1"
        Me.PrimaryBusinessObject = Me.OrderItemsBO1
        Me.Text = "Form1"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As MicroFour.StrataFrame.UI.Windows.Forms.Button
    Friend WithEvents ListView1 As MicroFour.StrataFrame.UI.Windows.Forms.ListView
    Friend WithEvents colOrderNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colProduct As System.Windows.Forms.ColumnHeader
    Friend WithEvents colQuantity As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSubtotal As System.Windows.Forms.ColumnHeader
    Friend WithEvents colOrderDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents OrderItemsBO1 As OrderItemsBO
    Friend WithEvents colProductPrice As System.Windows.Forms.ColumnHeader

End Class
End Namespace
