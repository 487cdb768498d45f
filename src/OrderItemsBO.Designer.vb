Imports MicroFour.StrataFrame.Business


Namespace ExportExcel
<Serializable()> _
Public Class OrderItemsBO

    Inherits BusinessLayer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    '''  The list of required fields for the business object.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Overrides Property RequiredFields() As MicroFour.StrataFrame.Business.RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As MicroFour.StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property
    '''<summary>
    ''' The relationship to its parent data source.
    '''</summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Overrides Property ParentRelationship() As MicroFour.StrataFrame.Business.IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As MicroFour.StrataFrame.Business.IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property

#Region "BusinessObject"

#Region "AllFieldNames"

    ''' <summary>
    ''' All the fields for the table or view being modeled.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[orit_pk],[orit_or_pk],[orit_prod_pk],[orit_Quantity],[orit_Created],[orit_Version]"
        End Get
    End Property

#End Region
#Region "Database"

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrameSample"
        End Get
    End Property


#End Region
#Region "PrimaryKeyFields"

    Shared _PrimaryKeyFields() As String = New String() {"orit_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

#End Region
#Region "TableName"

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "OrderItems"
        End Get
    End Property

#End Region
#Region "TableSchema"

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

#End Region
#Region "CreateTableSchema"

    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Dim ResultSchema(5) As System.Data.DataColumn
        ResultSchema(0) = New System.Data.DataColumn("orit_pk", GetType(System.Int32))
        ResultSchema(1) = New System.Data.DataColumn("orit_or_pk", GetType(System.Int32))
        ResultSchema(2) = New System.Data.DataColumn("orit_prod_pk", GetType(System.Int32))
        ResultSchema(3) = New System.Data.DataColumn("orit_Quantity", GetType(System.Double))
        ResultSchema(4) = New System.Data.DataColumn("orit_Created", GetType(System.DateTime))
        ResultSchema(5) = New System.Data.DataColumn("orit_Version", GetType(System.Int32))
        Return ResultSchema
    End Function

#End Region
#Region "Business Rules"

#Region "AddBrokenRule"

    ''' <summary>
    ''' Adds a Broken Rule to the BusinessLayer
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal Field As OrderItemsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule to the BusinessLayer
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

#End Region
#Region "AddBrokenRuleByKey"

    ''' <summary>
    ''' Adds a Broken Rule to the BusinessLayer by a resource key
    ''' </summary>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As OrderItemsBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule to the BusinessLayer by a resource key
    ''' </summary>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

#End Region

#Region "AllFieldsList"

    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property
    Private Shared _AllFieldsList As List(Of String)

#End Region


#Region "FieldDbTypes"

    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property
    Private Shared _FieldDbTypes As Dictionary(Of String, System.Data.DbType)

#End Region
#Region "FieldEnums"

    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary

#End Region


#Region "FieldLengths"

    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property
    Private Shared _FieldLengths As Dictionary(Of String, Integer)

#End Region
#Region "FieldNativeDbTypes"

    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property
    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)

#End Region
#Region "FieldPermissionKeys"

    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)

#End Region

#End Region
#End Region
#Region "BusinessFields"
#Region "orit_pk"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_pk")> _
    Public Property orit_pk() As Integer
        Get
            Return CurrentRow.Item("orit_pk")
        End Get
        Set(ByVal value As Integer)
            CurrentRow.Item("orit_pk") = value
        End Set
    End Property

#End Region
#Region "orit_or_pk"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_or_pk")> _
    Public Property orit_or_pk() As Integer
        Get
            Return CurrentRow.Item("orit_or_pk")
        End Get
        Set(ByVal value As Integer)
            CurrentRow.Item("orit_or_pk") = value
        End Set
    End Property

#End Region
#Region "orit_prod_pk"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_prod_pk")> _
    Public Property orit_prod_pk() As Integer
        Get
            Return CurrentRow.Item("orit_prod_pk")
        End Get
        Set(ByVal value As Integer)
            CurrentRow.Item("orit_prod_pk") = value
        End Set
    End Property

#End Region
#Region "orit_Quantity"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_Quantity")> _
    Public Property orit_Quantity() As Double
        Get
            Return CurrentRow.Item("orit_Quantity")
        End Get
        Set(ByVal value As Double)
            CurrentRow.Item("orit_Quantity") = value
        End Set
    End Property

#End Region
#Region "orit_Created"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_Created")> _
    Public Property orit_Created() As Date
        Get
            Return CurrentRow.Item("orit_Created")
        End Get
        Set(ByVal value As Date)
            CurrentRow.Item("orit_Created") = value
        End Set
    End Property

#End Region
#Region "orit_Version"

    <MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Description("orit_Version")> _
    Public Property orit_Version() As Integer
        Get
            Return CurrentRow.Item("orit_Version")
        End Get
        Set(ByVal value As Integer)
            CurrentRow.Item("orit_Version") = value
        End Set
    End Property

#End Region
#End Region
#Region "EnumsAndConstants"

    Enum OrderItemsBOFieldNames
        [orit_pk]
        [orit_or_pk]
        [orit_prod_pk]
        [orit_Quantity]
        [orit_Created]
        [orit_Version]
        [CUSTOM_FIELD]
    End Enum
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(OrderItemsBOFieldNames)
    End Function


#End Region
#Region "Security"

#Region "CreateNewFieldSecurityEventArgs"

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, _
                                                        ByVal CustomField As String, _
                                                        ByVal PermissionKey As String, _
                                                        ByVal Perm As MicroFour.StrataFrame.Security.PermissionInfo) As MicroFour.StrataFrame.Business.CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of OrderItemsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

#End Region
#Region "CheckFieldSecurity"

    'Declare the event that will be triggered when field security needs 
    ' to be checked.
    Public Event CheckFieldSecurity As CheckFieldSecurityEventHandler

    Public Delegate Sub CheckFieldSecurityEventHandler(ByVal sender As Object, _
                                                         ByVal e As CheckFieldSecurityEventArgs(Of OrderItemsBOFieldNames))

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As MicroFour.StrataFrame.Business.CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of OrderItemsBOFieldNames)))
    End Sub

#End Region

#End Region
#Region "BindableProperties"
#Region "ProductName"

    <System.ComponentModel.Description("Product name"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    Public ReadOnly Property ProductName() As String
        Get
            If String.IsNullOrEmpty(orit_prod_pk) Then
                Return String.Empty
            Else
                Dim product As New ProductsBO
                product.FillByPrimaryKey(orit_prod_pk)
                If product.Count = 1 Then
                    Return product.prod_Name
                Else
                    Return String.Empty
                End If
            End If
        End Get
    End Property

#End Region 'ProductName
#Region "ProductPrice"

    <System.ComponentModel.Description("Product price"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    Public ReadOnly Property ProductPrice() As Decimal
        Get
            Dim product As New ProductsBO
            product.FillByPrimaryKey(orit_prod_pk)
            If product.Count = 1 Then
                Return product.prod_Price
            Else
                Return 0D
            End If
        End Get
    End Property

#End Region 'ProductPrice
#Region "Subtotal"

    <System.ComponentModel.Description("Subtotal"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     MicroFour.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditorAttribute()> _
    Public ReadOnly Property Subtotal() As Decimal
        Get
            Return CType(ProductPrice, Double) * orit_Quantity
        End Get
    End Property

#End Region 'Subtotal
#End Region 'BindableProperties
#Region "PropertyDescriptors"
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of OrderItemsBO.OrderItemsBOFieldNames)

        Private Shared _ComponentType As Type = GetType(OrderItemsBO)

        Public Sub New(ByVal fieldEnum As OrderItemsBO.OrderItemsBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New(fieldEnum, fieldType)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Select Case Field
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_pk
                    Return CType(component, OrderItemsBO).orit_pk
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_or_pk
                    Return CType(component, OrderItemsBO).orit_or_pk
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_prod_pk
                    Return CType(component, OrderItemsBO).orit_prod_pk
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Quantity
                    Return CType(component, OrderItemsBO).orit_Quantity
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Created
                    Return CType(component, OrderItemsBO).orit_Created
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Version
                    Return CType(component, OrderItemsBO).orit_Version
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Field
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_pk
                    CType(component, OrderItemsBO).orit_pk = CType(value, Integer)
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_or_pk
                    CType(component, OrderItemsBO).orit_or_pk = CType(value, Integer)
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_prod_pk
                    CType(component, OrderItemsBO).orit_prod_pk = CType(value, Integer)
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Quantity
                    CType(component, OrderItemsBO).orit_Quantity = CType(value, Double)
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Created
                    CType(component, OrderItemsBO).orit_Created = CType(value, Date)
                Case OrderItemsBO.OrderItemsBOFieldNames.orit_Version
                    CType(component, OrderItemsBO).orit_Version = CType(value, Integer)
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property
    End Class

    Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            'This code makes sure this routine isn't run more than once.
            Dim result As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return result
        End Get
    End Property

    Shared _PropertyDescriptors As PropertyDescriptorDictionary
    Shared Sub New()
        _PropertyDescriptors = New PropertyDescriptorDictionary(11)
        _PropertyDescriptors.Add("orit_pk", New FieldDescriptor(OrderItemsBOFieldNames.orit_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("orit_or_pk", New FieldDescriptor(OrderItemsBOFieldNames.orit_or_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("orit_prod_pk", New FieldDescriptor(OrderItemsBOFieldNames.orit_prod_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("orit_Quantity", New FieldDescriptor(OrderItemsBOFieldNames.orit_Quantity, GetType(System.Double)))
        _PropertyDescriptors.Add("orit_Created", New FieldDescriptor(OrderItemsBOFieldNames.orit_Created, GetType(System.DateTime)))
        _PropertyDescriptors.Add("orit_Version", New FieldDescriptor(OrderItemsBOFieldNames.orit_Version, GetType(System.Int32)))

        _AllFieldsList = New List(Of String)(6) 'Start the list at the size of the fields
        _AllFieldsList.Add("orit_pk")
        _AllFieldsList.Add("orit_or_pk")
        _AllFieldsList.Add("orit_prod_pk")
        _AllFieldsList.Add("orit_Quantity")
        _AllFieldsList.Add("orit_Created")
        _AllFieldsList.Add("orit_Version")

        _FieldDbTypes = New Dictionary(Of String, System.Data.DbType)(6)
        _FieldDbTypes.Add("orit_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("orit_or_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("orit_prod_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("orit_Quantity", System.Data.DbType.Double)
        _FieldDbTypes.Add("orit_Created", System.Data.DbType.DateTime)
        _FieldDbTypes.Add("orit_Version", System.Data.DbType.Int32)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(7)
        _FieldEnums.Add("orit_pk", OrderItemsBOFieldNames.orit_pk)
        _FieldEnums.Add("orit_or_pk", OrderItemsBOFieldNames.orit_or_pk)
        _FieldEnums.Add("orit_prod_pk", OrderItemsBOFieldNames.orit_prod_pk)
        _FieldEnums.Add("orit_Quantity", OrderItemsBOFieldNames.orit_Quantity)
        _FieldEnums.Add("orit_Created", OrderItemsBOFieldNames.orit_Created)
        _FieldEnums.Add("orit_Version", OrderItemsBOFieldNames.orit_Version)
        _FieldEnums.Add("CUSTOM_FIELD", OrderItemsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(6)
        _FieldLengths.Add("orit_pk", 0)
        _FieldLengths.Add("orit_or_pk", 0)
        _FieldLengths.Add("orit_prod_pk", 0)
        _FieldLengths.Add("orit_Quantity", 0)
        _FieldLengths.Add("orit_Created", 0)
        _FieldLengths.Add("orit_Version", 0)

        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(6)
        _FieldNativeDbTypes.Add("orit_pk", 8)
        _FieldNativeDbTypes.Add("orit_or_pk", 8)
        _FieldNativeDbTypes.Add("orit_prod_pk", 8)
        _FieldNativeDbTypes.Add("orit_Quantity", 6)
        _FieldNativeDbTypes.Add("orit_Created", 4)
        _FieldNativeDbTypes.Add("orit_Version", 8)

        _FieldPermissionKeys = New Dictionary(Of String, String)(6)
    End Sub
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

#End Region 'PropertyDescriptors
#Region "Constructors"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        'Don't remove these two lines.
        InitializeComponent()
        AddHandlers()
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        'Don't remove these two lines.
        Container.Add(Me)
        InitializeComponent()
        AddHandlers()
    End Sub

    ''' <summary>
    ''' This constructor is for security reasons and should not be called
    ''' directly from outside the class.
    ''' </summary>
    ''' <param name="info">This gets passed by the .NET Framework.  Do not fill it.</param>
    ''' <param name="context">This gets passed by the .NET Framework.  Do not fill it.</param>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'Don't remove these two lines.
        InitializeComponent()
        AddHandlers()
    End Sub
#End Region
#Region "HandlerCode"

    Private Sub AddHandlers()
        AddHandler Me.CheckRulesOnCurrentRow, AddressOf OrderItemsBO_CheckRulesOnCurrentRow
        AddHandler Me.SetDefaultValues, AddressOf OrderItemsBO_SetDefaultValues
    End Sub

#End Region
    Public Sub Fill100()
        FillDataTable("Select TOP 100 * From OrderItems ORDER BY orit_pk DESC")
    End Sub

    Private Sub OrderItemsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        'Code for checking business rules to store on the Current Row should go here.
    End Sub
    Private Sub OrderItemsBO_SetDefaultValues()
        'Code for setting the Default Values for the Current Row should go here.
    End Sub
#Region "Implementable Code"
    Protected Overrides Function GetCustomBindablePropertyDescriptors() As MicroFour.StrataFrame.Business.FieldPropertyDescriptor()
        Return New MicroFour.StrataFrame.Business.FieldPropertyDescriptor() {New ReflectionPropertyDescriptor("ProductName", GetType(OrderItemsBO)), _
                                                                      New ReflectionPropertyDescriptor("ProductPrice", GetType(OrderItemsBO)), _
                                                                      New ReflectionPropertyDescriptor("Subtotal", GetType(OrderItemsBO))}
    End Function
#End Region 'Implementable Code

End Class
End Namespace
