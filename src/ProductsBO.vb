Imports MicroFour.StrataFrame.Business


Namespace ExportExcel
''' <summary>
''' Comment data in the business object is Serializable, and so is BusinessLayer, which it inherits.
''' </summary>
<Serializable()> _
Public Class ProductsBO

    Inherits BusinessLayer

#Region "BusinessObject"

    ''' <summary>
    ''' This is a data source name, not a connection string.
    ''' </summary>
    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrameSample"
        End Get
    End Property

    ''' <summary>
    ''' This array is Shared, so every instance returns the same array. Changing an element through
    ''' PrimaryKeyFields changes the key for all ProductsBO objects.
    ''' </summary>
    Shared _PrimaryKeyFields() As String = New String() {"prod_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "Products"
        End Get
    End Property

    ''' <summary>
    ''' The array's upper bound is 2, which gives three columns. Their names must match the strings
    ''' that the field properties below use to index CurrentRow, or those lookups fail.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Dim ResultSchema(2) As System.Data.DataColumn
        ResultSchema(0) = New System.Data.DataColumn("prod_pk", GetType(System.Int32))
        ResultSchema(1) = New System.Data.DataColumn("prod_Name", GetType(System.String))
        ResultSchema(2) = New System.Data.DataColumn("prod_Price", GetType(System.Decimal))
        Return ResultSchema
    End Function

#End Region
#Region "BusinessFields"

    Public Property prod_Name() As String
        Get
            Return CurrentRow.Item("prod_Name")
        End Get
        Set(ByVal value As String)
            CurrentRow.Item("prod_Name") = value
        End Set
    End Property

    Public Property prod_Price() As Decimal
        Get
            ' The row gives back an Object that is converted implicitly to Decimal, so a DBNull
            ' price throws InvalidCastException instead of giving zero.
            Return CurrentRow.Item("prod_Price")
        End Get
        Set(ByVal value As Decimal)
            CurrentRow.Item("prod_Price") = value
        End Set
    End Property

#End Region

End Class
End Namespace
